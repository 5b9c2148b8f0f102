' Keeps the marker signatures of one mind-map topic, which are stored on the topic as a
' comma-separated "SignatureList" attribute in the "PowerMarkers" namespace, with a "$$" suffix
' marking an auto marker. The constructor or Reload parses that attribute into clsSignature
' objects, and every loaded entry starts flagged as Abandon. Callers then use Add or Update to
' confirm the entries still in use or to append new ones. Save writes back only the entries that
' are not abandoned, so the expected order is Reload, then Add/Update, then Save. Lookups match
' the signature text exactly and use the first matching entry.
Option Explicit On

Imports Elnerex.MindManager

''' <summary>
''' Invariant: o__Signatures always holds exactly i__Count entries, because it is resized to the
''' exact length on load and grown by one slot per appended entry.
''' </summary>
Friend Class clsSignatureList
    '------------------------------------------------------------------------------
    Friend Sub Destroy()
        '-------------------
        'Release references
        '-------------------

        Dim i_Index As Integer

        ' Each element is released before the array itself; the count, the stored attribute text
        ' and the topic are then reset, so Reload always starts from an empty list.
        For i_Index = 0 To Me.i__Count - 1
            Me.o__Signatures(i_Index) = Nothing

        Next
        Me.o__Signatures = Nothing
        Me.i__Count = 0
        Me.s__TopicSig = ""
        Me.m__Topic = Nothing

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Sub New(ByVal m_Topic As Interop.Topic)
        ' A Nothing topic produces an empty list with no topic attached.
        Me.Reload(m_Topic)
    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Sub Reload(ByVal m_Topic As Interop.Topic)

        '-------------------
        'Topic to get from
        '-------------------
        Me.Destroy()

        ' With no topic the list stays empty and s__TopicSig stays "", so a later Save finds no
        ' change and writes nothing.
        If m_Topic Is Nothing Then Exit Sub '==>
        Me.m__Topic = m_Topic

        '---
        'Get the signatures of other marker groups as they might contain the same markers
        '---
        Try
            ' The namespace and the attribute are checked before reading; if any interop call
            ' throws, the stored text is reset to "", and the topic is treated as having no
            ' signatures.
            If Me.m__Topic.HasAttributesNamespace(Name:="PowerMarkers") Then
                If Me.m__Topic.Attributes("PowerMarkers").HasAttribute(strName:="SignatureList") Then
                    Me.s__TopicSig = Me.m__Topic.Attributes("PowerMarkers").GetAttributeValue(strName:="SignatureList")
                End If
            End If
        Catch ex As Exception
            Me.s__TopicSig = ""
        End Try

        '----------------
        'Extract markers
        '----------------
        If Me.s__TopicSig.Length > 0 Then
            '---
            'First count them
            '---
            Dim a_Sig() As String
            Dim b_IsAutoMarker As Boolean
            Dim i_Index As Integer

            ' Example: "3,7$$" splits into "3" and "7$$", which gives a count of UBound 1 + 1 = 2;
            ' the second item is stripped to "7" and flagged as an auto marker.
            a_Sig = Me.s__TopicSig.Split(","c)

            Me.i__Count = UBound(a_Sig) + 1

            ReDim Me.o__Signatures(0 To Me.i__Count - 1)

            For i_Index = 0 To Me.i__Count - 1
                b_IsAutoMarker = False

                If a_Sig(i_Index).EndsWith(value:="$$") Then
                    b_IsAutoMarker = True
                    a_Sig(i_Index) = a_Sig(i_Index).Substring(startIndex:=0, length:=a_Sig(i_Index).Length - "$$".Length)
                End If

                ' Loaded entries start abandoned, so Save drops any of them that Add or Update
                ' does not confirm first.
                Me.o__Signatures(i_Index) = New clsSignature(s_Text:=a_Sig(i_Index), b_IsAutoMarker:=b_IsAutoMarker, b_Abandon:=True)

            Next

        End If

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend ReadOnly Property Count() As Integer
        Get
            Return Me.i__Count

        End Get
    End Property
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Default Friend ReadOnly Property Item(ByVal i_Index As Integer) As clsSignature
        Get
            ' An index outside 0..Count-1 returns Nothing instead of throwing.
            If i_Index >= 0 And i_Index <= Me.i__Count - 1 Then
                Return Me.o__Signatures(i_Index)
            Else
                Return Nothing
            End If
        End Get
    End Property
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Function ContainsMarker(ByVal s_Signature As String, Optional ByVal b_ObserveAutoMarker As Boolean = False, Optional ByVal b_IsAutoMarker As Boolean = True) As Boolean

        Dim i_Index As Integer

        ' Returns False when the text is absent. When b_ObserveAutoMarker is set, a match also
        ' needs its auto flag to equal b_IsAutoMarker; otherwise any match counts. The Abandon
        ' state is ignored here.
        i_Index = Me.f_ContainsMarker(s_Signature)

        ContainsMarker = False
        If i_Index = N_NoIndex Then Exit Function

        If b_ObserveAutoMarker Then
            ContainsMarker = (Me.o__Signatures(i_Index).IsAutoMarker = b_IsAutoMarker)
        Else
            ContainsMarker = True

        End If

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Function ContainsSavedMarker(ByVal s_Signature As String) As Boolean

        Dim i_Index As Integer

        ' True only when the entry exists and is not abandoned, that is, when Save would write it.
        i_Index = Me.f_ContainsMarker(s_Signature)
        ContainsSavedMarker = False
        If i_Index = N_NoIndex Then Exit Function

        ContainsSavedMarker = (Not Me.o__Signatures(i_Index).Abandon)

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Private Function f_ContainsMarker(ByVal s_Signature As String) As Integer

        Dim i_Index As Integer

        ' Linear scan that returns the index of the first entry whose Text equals the argument, or
        ' N_NoIndex when there is none.
        f_ContainsMarker = N_NoIndex
        For i_Index = 0 To Me.i__Count - 1
            If Me.o__Signatures(i_Index).Text = s_Signature Then
                f_ContainsMarker = i_Index
                Exit For
            End If
        Next

    End Function
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Sub Add(ByVal s_NewSignature As String, ByVal b_IsAutoMarker As Boolean)

        Dim i_Index As Integer

        ' A duplicate text is never appended. The existing entry is only un-abandoned, and its
        ' auto flag is left as it was.
        i_Index = Me.f_ContainsMarker(s_NewSignature)

        If i_Index = N_NoIndex Then
            '---
            'New entry
            '---
            i_Index = Me.i__Count

            ' ReDim Preserve keeps the earlier entries while adding one slot.
            ReDim Preserve Me.o__Signatures(0 To i_Index)
            Me.o__Signatures(i_Index) = New clsSignature(s_Text:=s_NewSignature, b_IsAutoMarker:=b_IsAutoMarker, b_Abandon:=False)
            Me.i__Count += 1

        Else
            '---
            'Existing entry, reinsert as it may belong to other iterations of the marker group
            '---
            Me.o__Signatures(i_Index).Abandon = False
        End If

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Sub Update(ByVal s_NewSignature As String, ByVal b_IsAutoMarker As Boolean, ByVal s_GroupBase As String)

        '----------------------------------------------------------------
        'Update the marker list in such a way that related iterations
        'of the marker group are reckognized and treated accordingly;
        'instead of adding a new marker entry, the first found iteration
        'of the marker group is simply updated; further iterations of
        'the marker group are canceled
        '
        'If s_NewSignature.Length = 0 then cancel all iterations
        '----------------------------------------------------------------

        Dim b_Done As Boolean
        Dim i_Index As Integer

        ' An empty new signature starts b_Done as True, so every entry whose text begins with
        ' s_GroupBase is abandoned and nothing is appended. Otherwise the first prefix match is
        ' overwritten and later matches are abandoned. Example: with "A1,A2,B", base "A" and new
        ' "A3", the result is "A3", then "A2" abandoned, then "B"; Save writes "A3,B".
        b_Done = (s_NewSignature.Length = 0)

        For i_Index = 0 To Me.i__Count - 1

            If Me.o__Signatures(i_Index).Text.StartsWith(value:=s_GroupBase) Then

                If b_Done Then
                    Me.o__Signatures(i_Index).Abandon = True

                Else
                    Me.o__Signatures(i_Index).Text = s_NewSignature
                    Me.o__Signatures(i_Index).IsAutoMarker = b_IsAutoMarker
                    Me.o__Signatures(i_Index).Abandon = False

                    b_Done = True

                End If

            End If

        Next

        ' No entry carried the group prefix, so the new signature is appended as a live entry.
        If Not b_Done Then
            '---
            'New entry
            '---
            i_Index = Me.i__Count

            ReDim Preserve Me.o__Signatures(0 To i_Index)
            Me.o__Signatures(i_Index) = New clsSignature(s_Text:=s_NewSignature, b_IsAutoMarker:=b_IsAutoMarker, b_Abandon:=False)
            Me.i__Count += 1

        End If

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Sub Save()

        Dim s__NewSig As String
        Dim i_Index As Integer

        ' The text is rebuilt in array order from the entries that are not abandoned, adding "$$"
        ' back for auto markers; this mirrors the parsing in Reload.
        s__NewSig = ""

        If Me.i__Count > 0 Then

            For i_Index = 0 To Me.i__Count - 1
                If Not Me.o__Signatures(i_Index).Abandon Then
                    If s__NewSig.Length > 0 Then s__NewSig &= ","c
                    s__NewSig &= Me.o__Signatures(i_Index).Text
                    If Me.o__Signatures(i_Index).IsAutoMarker Then s__NewSig &= "$$"
                End If
            Next

        End If
        '-------------------------
        'Update if markers change
        '-------------------------
        If s__NewSig <> Me.s__TopicSig Then

            ' The write only happens when the text differs from the last loaded or saved text.
            ' Because the text is stored first, a repeated Save with the same content does
            ' nothing, even if the earlier write threw.
            Me.s__TopicSig = s__NewSig

            Dim b_Reinstate As Boolean

            ' Topic events are suspended for the attribute write; b_Reinstate receives the state
            ' that p_RestoreTopicEvents uses afterwards.
            Events.p_SuspendTopicEvents(b_Events:=b_Reinstate)

            Try
                ' An empty list removes the attribute instead of storing an empty value.
                If Me.s__TopicSig.Length > 0 Then

                    Me.m__Topic.Attributes("PowerMarkers").SetAttributeValue(strName:="SignatureList", strValue:=Me.s__TopicSig)

                Else
                    Me.m__Topic.Attributes("PowerMarkers").DeleteAttribute(strName:="SignatureList")

                End If
            Catch ex As Exception

            End Try

            Events.p_RestoreTopicEvents(b_Reinstate)

        End If

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Function Dump(ByVal s_Prefix As String, ByVal b_Extended As Boolean) As String

        Dim i_Index As Integer
        Dim s_Caption As String
        Dim s_Line As String
        Dim s_Item As String

        s_Caption = "%1%Marker signatures list for topic %2% (%3% items) %4%"
        s_Item = "%n%%1%  Item #%2%  Signature=%3% Abandon=%4%"

        s_Line = ""
        ' Extended output lists every entry with its index, text and Abandon flag; otherwise it
        ' shows the stored attribute text. In both cases the caption count includes abandoned
        ' entries.
        If b_Extended And Me.i__Count > 0 Then
            For i_Index = 0 To Me.i__Count - 1
                s_Line &= f_Format(s_Item _
                                   , s_Prefix, i_Index.ToString, Me.o__Signatures(i_Index).Text, Me.o__Signatures(i_Index).Abandon.ToString _
                                   )
            Next
        Else
            s_Line = f_Quote(Me.s__TopicSig)
        End If

        Dump = f_Format(s_Caption _
                        , s_Prefix _
                        , f_Quote(f_CleanTopicText(f_GetTopicText(Me.m__Topic))) _
                        , Me.i__Count.ToString _
                        , s_Line _
                        )

    End Function
    '------------------------------------------------------------------------------

    Private m__Topic As Interop.Topic

    Private i__Count As Integer = 0                     'Number of markers
    Private s__TopicSig As String = ""
    Private o__Signatures() As clsSignature             'Array of clsSignature objects

End Class

''' <summary>
''' Mutable holder for one signature. clsSignatureList edits these objects in place, for example in
''' Update.
''' </summary>
Friend Class clsSignature
    '------------------------------------------------------------------------------
    Friend Sub New(ByVal s_Text As String, ByVal b_IsAutoMarker As Boolean, ByVal b_Abandon As Boolean)

        Me.s__Text = s_Text
        Me.b__IsAutoMarker = b_IsAutoMarker
        Me.b__Abandon = b_Abandon

    End Sub
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Property Text() As String
        '-------------------------------------------------------
        'Delimited list of icon indices from left to right
        '-------------------------------------------------------
        Get
            Return Me.s__Text
        End Get
        Set(ByVal value As String)
            Me.s__Text = value
        End Set
    End Property
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Property IsAutoMarker() As Boolean
        Get
            Return Me.b__IsAutoMarker
        End Get
        Set(ByVal value As Boolean)
            Me.b__IsAutoMarker = value
        End Set
    End Property
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    Friend Property Abandon() As Boolean
        Get
            Return Me.b__Abandon
        End Get
        Set(ByVal value As Boolean)
            Me.b__Abandon = value
        End Set
    End Property
    '------------------------------------------------------------------------------

    Private s__Text As String               'Marker
    Private b__IsAutoMarker As Boolean      'Auto marker marker indicator
    ''' <summary>
    ''' When True, Save leaves the entry out of the attribute text.
    ''' </summary>
    Private b__Abandon As Boolean           '(Re)move marker indicator

End Class
