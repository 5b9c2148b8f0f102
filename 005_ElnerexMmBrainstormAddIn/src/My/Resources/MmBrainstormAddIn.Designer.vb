Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource module, for looking up localized strings. It is a module, so
    '''  My.Resources.MmBrainstormAddIn.X and My.Resources.X both reach the same string.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MmBrainstormAddIn

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this module.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Elnerex.MmBrainstormAddIn.MmBrainstormAddIn", GetType(MmBrainstormAddIn).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource module.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property btnAddCategorization() As String
            Get
                Return ResourceManager.GetString("btnAddCategorization", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnAddRefinement() As String
            Get
                Return ResourceManager.GetString("btnAddRefinement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnCategorizeNRefine() As String
            Get
                Return ResourceManager.GetString("btnCategorizeNRefine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnCustomChallenges() As String
            Get
                Return ResourceManager.GetString("btnCustomChallenges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnDefineChallenge() As String
            Get
                Return ResourceManager.GetString("btnDefineChallenge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnEdit() As String
            Get
                Return ResourceManager.GetString("btnEdit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnEditChallenges() As String
            Get
                Return ResourceManager.GetString("btnEditChallenges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnEnterIdeas() As String
            Get
                Return ResourceManager.GetString("btnEnterIdeas", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnExport() As String
            Get
                Return ResourceManager.GetString("btnExport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnFocusOnSelectedChallenge() As String
            Get
                Return ResourceManager.GetString("btnFocusOnSelectedChallenge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnGenerateIdeas() As String
            Get
                Return ResourceManager.GetString("btnGenerateIdeas", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnImport() As String
            Get
                Return ResourceManager.GetString("btnImport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnPredefinedChallenges() As String
            Get
                Return ResourceManager.GetString("btnPredefinedChallenges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnReset() As String
            Get
                Return ResourceManager.GetString("btnReset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Cancel_Button() As String
            Get
                Return ResourceManager.GetString("Cancel_Button", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cardClear() As String
            Get
                Return ResourceManager.GetString("cardClear", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cboCardTypeItem0() As String
            Get
                Return ResourceManager.GetString("cboCardTypeItem0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cboCardTypeItem1() As String
            Get
                Return ResourceManager.GetString("cboCardTypeItem1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cboCardTypeItem2() As String
            Get
                Return ResourceManager.GetString("cboCardTypeItem2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property connectImage1() As String
            Get
                Return ResourceManager.GetString("connectImage1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property connectName() As String
            Get
                Return ResourceManager.GetString("connectName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteCardToolStripMenuItem() As String
            Get
                Return ResourceManager.GetString("DeleteCardToolStripMenuItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dlgChallengeFilter() As String
            Get
                Return ResourceManager.GetString("dlgChallengeFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dlgConfirm1() As String
            Get
                Return ResourceManager.GetString("dlgConfirm1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dlgConfirm1Title() As String
            Get
                Return ResourceManager.GetString("dlgConfirm1Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dlgConfirm2() As String
            Get
                Return ResourceManager.GetString("dlgConfirm2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dlgConfirm2Title() As String
            Get
                Return ResourceManager.GetString("dlgConfirm2Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dlgConfirm4() As String
            Get
                Return ResourceManager.GetString("dlgConfirm4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dlgConfirm4Title() As String
            Get
                Return ResourceManager.GetString("dlgConfirm4Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dlgConfirm5() As String
            Get
                Return ResourceManager.GetString("dlgConfirm5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dlgConfirm5Title() As String
            Get
                Return ResourceManager.GetString("dlgConfirm5Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dlgConfirm6() As String
            Get
                Return ResourceManager.GetString("dlgConfirm6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dlgConfirm6Title() As String
            Get
                Return ResourceManager.GetString("dlgConfirm6Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ecCancel_Button() As String
            Get
                Return ResourceManager.GetString("ecCancel_Button", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ecOK_Button() As String
            Get
                Return ResourceManager.GetString("ecOK_Button", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EditCardToolStripMenuItem() As String
            Get
                Return ResourceManager.GetString("EditCardToolStripMenuItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorCardType() As String
            Get
                Return ResourceManager.GetString("errorCardType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorChallengemode() As String
            Get
                Return ResourceManager.GetString("errorChallengemode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorFileRead() As String
            Get
                Return ResourceManager.GetString("ErrorFileRead", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorMode() As String
            Get
                Return ResourceManager.GetString("ErrorMode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fdlgExporttitle() As String
            Get
                Return ResourceManager.GetString("fdlgExporttitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fdlgImportTitle() As String
            Get
                Return ResourceManager.GetString("fdlgImportTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fdlgLoadCards() As String
            Get
                Return ResourceManager.GetString("fdlgLoadCards", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fdlgSaveCards() As String
            Get
                Return ResourceManager.GetString("fdlgSaveCards", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fdlgSaveCardsFilter() As String
            Get
                Return ResourceManager.GetString("fdlgSaveCardsFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fileBranches() As String
            Get
                Return ResourceManager.GetString("fileBranches", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fileBranchesTemp() As String
            Get
                Return ResourceManager.GetString("fileBranchesTemp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fileCards() As String
            Get
                Return ResourceManager.GetString("fileCards", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fileChallenges() As String
            Get
                Return ResourceManager.GetString("fileChallenges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fileLocal() As String
            Get
                Return ResourceManager.GetString("fileLocal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property frmCardTitle() As String
            Get
                Return ResourceManager.GetString("frmCardTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property frmChallengesTitle() As String
            Get
                Return ResourceManager.GetString("frmChallengesTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property frmChallengesTitleEdit() As String
            Get
                Return ResourceManager.GetString("frmChallengesTitleEdit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property frmEditBranches() As String
            Get
                Return ResourceManager.GetString("frmEditBranches", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property frmEnterIdeasTitle() As String
            Get
                Return ResourceManager.GetString("frmEnterIdeasTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageCardBackL() As String
            Get
                Return ResourceManager.GetString("imageCardBackL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageCardBackM() As String
            Get
                Return ResourceManager.GetString("imageCardBackM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageCardBackS() As String
            Get
                Return ResourceManager.GetString("imageCardBackS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageCardHover_L() As String
            Get
                Return ResourceManager.GetString("imageCardHover_L", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageCardHover_M() As String
            Get
                Return ResourceManager.GetString("imageCardHover_M", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageCardHoverS() As String
            Get
                Return ResourceManager.GetString("imageCardHoverS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ImageCardLookL() As String
            Get
                Return ResourceManager.GetString("ImageCardLookL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ImageCardLookM() As String
            Get
                Return ResourceManager.GetString("ImageCardLookM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageCardLookS() As String
            Get
                Return ResourceManager.GetString("imageCardLookS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageDetach() As String
            Get
                Return ResourceManager.GetString("imageDetach", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageEdit() As String
            Get
                Return ResourceManager.GetString("imageEdit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageEnlarge() As String
            Get
                Return ResourceManager.GetString("imageEnlarge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageFavOff() As String
            Get
                Return ResourceManager.GetString("imageFavOff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageFavOn() As String
            Get
                Return ResourceManager.GetString("imageFavOn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageInfo() As String
            Get
                Return ResourceManager.GetString("imageInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageLeft() As String
            Get
                Return ResourceManager.GetString("imageLeft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageLeftFav() As String
            Get
                Return ResourceManager.GetString("imageLeftFav", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageReduce() As String
            Get
                Return ResourceManager.GetString("imageReduce", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageRight() As String
            Get
                Return ResourceManager.GetString("imageRight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property imageRightFav() As String
            Get
                Return ResourceManager.GetString("imageRightFav", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblAddCategorization() As String
            Get
                Return ResourceManager.GetString("lblAddCategorization", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblAddCategorizationHeader() As String
            Get
                Return ResourceManager.GetString("lblAddCategorizationHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblAddRefinement() As String
            Get
                Return ResourceManager.GetString("lblAddRefinement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblAddRefinementHeader() As String
            Get
                Return ResourceManager.GetString("lblAddRefinementHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblBranches() As String
            Get
                Return ResourceManager.GetString("lblBranches", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblBranchSet() As String
            Get
                Return ResourceManager.GetString("lblBranchSet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblChallenge() As String
            Get
                Return ResourceManager.GetString("lblChallenge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblChallengeCardHeader() As String
            Get
                Return ResourceManager.GetString("lblChallengeCardHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblDefineChallengeRow0() As String
            Get
                Return ResourceManager.GetString("lblDefineChallengeRow0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblDefineChallengeRow1() As String
            Get
                Return ResourceManager.GetString("lblDefineChallengeRow1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblDefineChallengeRow2() As String
            Get
                Return ResourceManager.GetString("lblDefineChallengeRow2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblDefineChallengeRow3() As String
            Get
                Return ResourceManager.GetString("lblDefineChallengeRow3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblGenerateIdeasRow0() As String
            Get
                Return ResourceManager.GetString("lblGenerateIdeasRow0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblGenerateIdeasRow1() As String
            Get
                Return ResourceManager.GetString("lblGenerateIdeasRow1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblGenerateIdeasRow2() As String
            Get
                Return ResourceManager.GetString("lblGenerateIdeasRow2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblIdea() As String
            Get
                Return ResourceManager.GetString("lblIdea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblInspirationCardHeader() As String
            Get
                Return ResourceManager.GetString("lblInspirationCardHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblNotes() As String
            Get
                Return ResourceManager.GetString("lblNotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblSelectChallenge() As String
            Get
                Return ResourceManager.GetString("lblSelectChallenge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LoadCardDeckToolStripMenuItem() As String
            Get
                Return ResourceManager.GetString("LoadCardDeckToolStripMenuItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MAError() As String
            Get
                Return ResourceManager.GetString("MAError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mmbrainstorm16Image() As String
            Get
                Return ResourceManager.GetString("mmbrainstorm16Image", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mmBrainstormingCmdKeytip() As String
            Get
                Return ResourceManager.GetString("mmBrainstormingCmdKeytip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mmChallenge() As String
            Get
                Return ResourceManager.GetString("mmChallenge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mmChallengeImage() As String
            Get
                Return ResourceManager.GetString("mmChallengeImage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mmCommand2() As String
            Get
                Return ResourceManager.GetString("mmCommand2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mmCommand2Image() As String
            Get
                Return ResourceManager.GetString("mmCommand2Image", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mmIdea() As String
            Get
                Return ResourceManager.GetString("mmIdea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mmIdeaImage() As String
            Get
                Return ResourceManager.GetString("mmIdeaImage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mmInspiration() As String
            Get
                Return ResourceManager.GetString("mmInspiration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mmInspirationImage() As String
            Get
                Return ResourceManager.GetString("mmInspirationImage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NewCardToolStripMenuItem() As String
            Get
                Return ResourceManager.GetString("NewCardToolStripMenuItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property newset() As String
            Get
                Return ResourceManager.GetString("newset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OK_Button() As String
            Get
                Return ResourceManager.GetString("OK_Button", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveCardDeckToolStripMenuItem() As String
            Get
                Return ResourceManager.GetString("SaveCardDeckToolStripMenuItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property tabPredefinedChallenge() As String
            Get
                Return ResourceManager.GetString("tabPredefinedChallenge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnAddCategorization() As String
            Get
                Return ResourceManager.GetString("ttbtnAddCategorization", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnAddRefinement() As String
            Get
                Return ResourceManager.GetString("ttbtnAddRefinement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnCreateSet() As String
            Get
                Return ResourceManager.GetString("ttbtnCreateSet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnCustomChallenges() As String
            Get
                Return ResourceManager.GetString("ttbtnCustomChallenges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnDeleteSet() As String
            Get
                Return ResourceManager.GetString("ttbtnDeleteSet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnDetach() As String
            Get
                Return ResourceManager.GetString("ttbtnDetach", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnDetach2() As String
            Get
                Return ResourceManager.GetString("ttbtnDetach2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnEditCategorization() As String
            Get
                Return ResourceManager.GetString("ttbtnEditCategorization", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnEditRefinement() As String
            Get
                Return ResourceManager.GetString("ttbtnEditRefinement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnEnterIdeas() As String
            Get
                Return ResourceManager.GetString("ttbtnEnterIdeas", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnFavorite() As String
            Get
                Return ResourceManager.GetString("ttbtnFavorite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnFavoriteTrue() As String
            Get
                Return ResourceManager.GetString("ttbtnFavoriteTrue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnFocusOnSelectedChallenge() As String
            Get
                Return ResourceManager.GetString("ttbtnFocusOnSelectedChallenge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnInfo() As String
            Get
                Return ResourceManager.GetString("ttbtnInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnNext() As String
            Get
                Return ResourceManager.GetString("ttbtnNext", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnNextFavorite() As String
            Get
                Return ResourceManager.GetString("ttbtnNextFavorite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnPredefinedChallenges() As String
            Get
                Return ResourceManager.GetString("ttbtnPredefinedChallenges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnPrevious() As String
            Get
                Return ResourceManager.GetString("ttbtnPrevious", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnPreviousFavorite() As String
            Get
                Return ResourceManager.GetString("ttbtnPreviousFavorite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttbtnReset() As String
            Get
                Return ResourceManager.GetString("ttbtnReset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttCancel_Button() As String
            Get
                Return ResourceManager.GetString("ttCancel_Button", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttcboAddCategorization() As String
            Get
                Return ResourceManager.GetString("ttcboAddCategorization", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttcboAddRefinement() As String
            Get
                Return ResourceManager.GetString("ttcboAddRefinement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttcboCardType() As String
            Get
                Return ResourceManager.GetString("ttcboCardType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttchbtnCancel() As String
            Get
                Return ResourceManager.GetString("ttchbtnCancel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttchbtnEdit() As String
            Get
                Return ResourceManager.GetString("ttchbtnEdit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttchbtnExport() As String
            Get
                Return ResourceManager.GetString("ttchbtnExport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttchbtnImport() As String
            Get
                Return ResourceManager.GetString("ttchbtnImport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttchbtnReset() As String
            Get
                Return ResourceManager.GetString("ttchbtnReset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttchbtnSave() As String
            Get
                Return ResourceManager.GetString("ttchbtnSave", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttchCancel_Button() As String
            Get
                Return ResourceManager.GetString("ttchCancel_Button", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttchOK_Button() As String
            Get
                Return ResourceManager.GetString("ttchOK_Button", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttconnect1() As String
            Get
                Return ResourceManager.GetString("ttconnect1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttecCancel_Button() As String
            Get
                Return ResourceManager.GetString("ttecCancel_Button", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttecOK_Button() As String
            Get
                Return ResourceManager.GetString("ttecOK_Button", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ttOK_Button() As String
            Get
                Return ResourceManager.GetString("ttOK_Button", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property txtChallenge() As String
            Get
                Return ResourceManager.GetString("txtChallenge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property txtIdea() As String
            Get
                Return ResourceManager.GetString("txtIdea", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
