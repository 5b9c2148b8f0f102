Option Strict On
Option Explicit On

imports System.Windows.Forms
imports mm=Elnerex.MindManager.Interop

REM Management of the database that records which marker groups are managed by PMs
REM and what event handlers are associated with that marker group

Friend Class clsDefconBehaviours
REM ----------------------------------------------------------------------------
REM ------------------- CONSTANTS ----------------------------------------------
REM ----------------------------------------------------------------------------
Private Const E_DefGroupBehaviour As enumManagedBehaviour = _
  enumManagedBehaviour.mgb_HotListOnly

''' <summary>
''' Registry key used both by the constructor to read the list and by Save to write it, so renaming
''' it loses the stored list.
''' </summary>
Private Const T_DefaultConfig As String = "DefconBehaviours"
''' <summary>
''' Each record is stored as five comma-separated fields: type number, name, behaviour suffix, then
''' two empty reserved fields. Save and the constructor must agree on this size.
''' </summary>
Private Const K_SerialisationBlockSize As Integer = 5

REM ----------------------------------------------------------------------------
REM ------------------- PRIVATE MEMBER VARIABLES -------------------------------
REM ----------------------------------------------------------------------------
Private i__Count As Integer = 0
Private s__Serialised As String = ""
Private e__Types() As mm.MmMapMarkerGroupType
Private s__Names() As String
Private e__Behaviours() As enumManagedBehaviour

REM ----------------------------------------------------------------------------
REM ------------------- PUBLIC METHODS -----------------------------------------
REM ----------------------------------------------------------------------------

REM ----------------------------------------------------------------------------
REM Initialise
Friend Sub New()
REM Populate stores from previous session
  Clear()
  ' The raw stored text is kept as read, even if parsing fails below, so Dump shows what was
  ' actually loaded.
  s__Serialised = f_ReadStringOption(T_DefaultConfig, "", "")
  Dim s_Config As String = s__Serialised
  If s_Config.Length > 0 Then
      Try
        ' Names never contain commas because f_CleanName strips them, so every comma is a field
        ' separator.
        Dim s_Args() As String = s__Serialised.Split(","c)
        ' The bound stops two short so that i+2 always exists. Example: two records give ten
        ' fields, UBound 9, so i runs 0 and 5.
        For i as Integer = 0 To Ubound(s_Args) - 2 Step K_SerialisationBlockSize
          Add(CType(s_Args(i), mm.MmMapMarkerGroupType), s_Args(i+1), _
            f_SuffixToBehaviour(s_Args(i+2)))
        Next
      Catch ex as Exception
        ' Any bad record, such as a non-numeric type or an unknown suffix, discards every record
        ' read so far, and the defaults below are used instead.
        Clear()
        s_Config = ""
      End Try
  End If
  ' Reached both when nothing was stored and when the stored text failed to parse. Default entries
  ' have empty names, which match any name only for mandatory group types.
  If s_Config.Length = 0 Then

REM No serialised info, setup defaults. Ensures that dormant updates will be
REM triggered when the user asks for them.
    Add(CType(3, mm.MmMapMarkerGroupType), "" _
      , E_DefGroupBehaviour)
    Add(CType(4, mm.MmMapMarkerGroupType), "" _
      , E_DefGroupBehaviour)
    Add(CType(7, mm.MmMapMarkerGroupType), "" _
      , E_DefGroupBehaviour)
    Add(CType(8, mm.MmMapMarkerGroupType), "" _
      , E_DefGroupBehaviour)
    Add(CType(5, mm.MmMapMarkerGroupType), "" _
      , E_DefGroupBehaviour)
    Add(CType(1, mm.MmMapMarkerGroupType), "" _
      , E_DefGroupBehaviour)
    Add(CType(2, mm.MmMapMarkerGroupType), "" _
      , E_DefGroupBehaviour)
    Add(CType(6, mm.MmMapMarkerGroupType), "" _
      , E_DefGroupBehaviour)
    Add(CType(9, mm.MmMapMarkerGroupType), "" _
      , E_DefGroupBehaviour)
 End If

End Sub

REM ----------------------------------------------------------------------------
REM is mapmarker group managed in map?
Friend Function AppliesToMap( _
  ByVal m_Document As mm.Document) As Boolean
  ' An entry marked unmanaged is skipped. A mandatory group type counts at once without looking at
  ' the map. Any other type needs a map group of the same type whose name matches, ignoring case
  ' and behaviour text.
  AppliesToMap = False
  For i_Cycle As Integer = 0 To i__Count - 1
     Select Case e__Behaviours(i_Cycle)
       Case Is = enumManagedBehaviour.mgb_Unmanaged
         REM behaviour not referenced
         Continue For
       Case Else
         If f_IsMandatoryGroupType(e__Types(i_Cycle)) Then
           AppliesToMap = True
           Exit Function
         End If
         Dim m_Group As mm.MapMarkerGroup
         For Each m_Group In m_Document.MapMarkerGroups
           If m_Group.Type = e__Types(i_Cycle) Then
             If f_RemoveBehaviourFromString(m_Group.Name).ToUpper _
               = f_RemoveBehaviourFromString(s__Names(i_Cycle)).ToUpper Then
               AppliesToMap = True
               ' This leaves only the loop over map groups. The outer loop still runs, but the
               ' result stays True.
               Exit For
             End If
           End If
         Next
      End Select
   Next  
End Function
     
REM ----------------------------------------------------------------------------
REM Get behaviour
Friend Function Behaviour( _
  ByVal e_Type As mm.MmMapMarkerGroupType, _
  Optional ByVal s_Name As String = "") _
  As enumManagedBehaviour
  ' A type and name that are not recorded get the default behaviour, not unmanaged.
  Dim i_Index As Integer = f_Contains(e_Type, s_Name)
  If i_Index < 0 Then
    Behaviour = E_DefGroupBehaviour
  Else
    Behaviour = e__Behaviours(i_Index)
  End If
End Function      

REM ----------------------------------------------------------------------------
REM Clear 'database'
Friend Sub Clear()  
REM Assign null values to each member
  i__Count = 0
  ' ReDim Preserve on a Nothing array creates a new one, so Add still works after Clear.
  e__Types = Nothing
  s__Names = Nothing
  e__Behaviours = Nothing
End Sub

REM ----------------------------------------------------------------------------
REM Add a mapmarker group
Friend Function Add( _
  ByVal e_Type As mm.MmMapMarkerGroupType, _
  ByVal s_Name As String, _
  ByVal e_Behaviour As enumManagedBehaviour) _
  As Integer
  ' A type and name already present keep their slot and only have their behaviour replaced. The
  ' return value is the slot index in either case.
  Dim i_Pointer As Integer = f_Contains(e_Type, s_Name)
  Select Case i_Pointer
    Case Is < 0
REM group type not recorded in database, add it
      ReDim Preserve e__Types(i__Count)
      e__Types(i__Count) = e_Type
      ReDim Preserve s__Names(i__Count)
      ' Commas are stripped here so that the name cannot break the comma-separated layout that
      ' Save writes.
      s__Names(i__Count) = f_CleanName(s_Name)
      ReDim Preserve e__Behaviours(i__Count)
      i_Pointer = i__Count
      i__Count += 1
  End Select
  REM (re)assign behaviour
  e__Behaviours(i_Pointer) = e_Behaviour
  Add = i_Pointer
End Function

REM ----------------------------------------------------------------------------
REM Private subroutines
REM ----------------------------------------------------------------------------

REM ----------------------------------------------------------------------------
REM does group type/marker exist in database?
Private Function f_Contains( _
  e_Type As mm.MmMapMarkerGroupType, _
  s_Name As String) As Integer
REM Note: If the name provided is an empty string, then all system-defined 
REM marker types match
  Dim i_Pointer As Integer = -1
  ' For a mandatory group type the name is ignored, so the first entry of that type matches.
  If f_IsMandatoryGroupType(e_Type) Then
    s_Name = ""
  Else
    s_Name = f_CleanName(s_Name).ToUpper
    ' A blank name becomes a single space. No trimmed stored name equals a space, so a blank name
    ' never matches a non-mandatory entry.
    If s_Name.Length = 0 Then
      s_Name = " "
    End If
  End If
  For i_Cycle As Integer = 0 To i__Count - 1
    If e_Type = e__Types(i_Cycle) Then
      REM also name?
      If s_Name.Length = 0 _
        Or s_Name = s__Names(i_Cycle).ToUpper Then
        REM e_Type/s_Name exists in database
        i_Pointer = i_Cycle
        ' Only the first matching entry is used.
        Exit For
      End If
    End If
  Next
  f_Contains = i_Pointer
End Function

REM ----------------------------------------------------------------------------
REM
Private Function f_CleanName( _
  s_Name As String) As String
REM sanitise supplied name
  f_CleanName = s_Name.Trim.Replace(",","")
End Function

REM ----------------------------------------------------------------------------
REM write current 'database' to file
Friend Sub Save()
  s__Serialised = ""
  For i_Cycle As Integer = 0 To i__Count - 1
    If s__Serialised.Length > 0 Then
      s__Serialised &= ","
    End If
    ' The type is written as its integer value, which is the form the constructor converts back
    ' with CType.
    s__Serialised &= CInt(e__Types(i_Cycle)).tostring
    s__Serialised &= "," & s__Names(i_Cycle)
    s__Serialised &= "," & f_BehaviourToSuffix(e__Behaviours(i_Cycle))
    REM provision for more config data
    s__Serialised &= ","
    s__Serialised &= ","
  Next
  p_WriteStringOption(T_DefaultConfig, s__Serialised, "") 
End Sub

REM ----------------------------------------------------------------------------
REM Dump
Friend Function Dump( _
  ByVal s_Prefix As String, _
  ByVal b_Extended As Boolean) _
  As String
  Dump = ""
  For i_Cycle As Integer = 0 To i__Count - 1
    Dump &= f_Format("%n%Group type %1%, Name <%2%>, Behaviour = %3%", _
      e__Types(i_Cycle).toString, _
      s__Names(i_Cycle), f_BehaviourToString(e__Behaviours(i_Cycle)), _
            "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
  Next
  ' The record lines are built first and then wrapped in a header giving the count and the raw
  ' stored text.
  Dump = f_Format("%1% (%2% groups)%n%Serialised as <%3%>%4%", _
    s_Prefix, i__Count.ToString, s__Serialised, Dump, "%5%", "%6%", "%7%", "%8%", "%9%") 
End Function

End Class
