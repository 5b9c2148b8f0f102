' Caches custom marker icons by signature and exports each icon once to a PNG file in the system
' temp folder. clsCustomIcons.Item finds an entry by its primary or secondary signature, or
' appends a new one, and passes the topic on so clsCustomIcon.Update can load the entry lazily.
' Update names the file from CleanSig and saves the topic's icon image there if the file is
' missing. It then stores the signature MindManager computes for that file as SecondarySig. Dump
' builds diagnostic text for the cache and for each entry.
Option Strict On
Option Explicit On

Imports Elnerex.MindManager.Interop
Imports System.IO

Friend Class clsCustomIcons

    ''' <summary>
    ''' Grows by one element per new icon and is Nothing until the first Item call; only the first
    ''' i__Count slots are valid.
    ''' </summary>
    Private o__CustomIcons() As clsCustomIcon
    Private i__Count As Integer = 0

    Friend Sub New()
        o__CustomIcons = Nothing
        i__Count = 0
    End Sub

    ''' <summary>
    ''' Returns the cached icon matching s_PrimarySig and creates it when absent. An existing entry
    ''' gets Update with m_Topic, so an entry created without a topic, or whose export failed, is
    ''' loaded once a topic is supplied.
    ''' </summary>
    Friend Function Item( _
            ByVal s_PrimarySig As String, _
            Optional ByVal m_Topic As Topic = Nothing _
        ) As clsCustomIcon

        Dim i_index As Integer = f_Contains(s_PrimarySig)

        If i_index >= 0 Then
            o__CustomIcons(i_index).Update(m_Topic)
        Else
            i_index = i__Count
            ' Example: with 2 cached icons, i_index is 2, and ReDim Preserve keeps slots 0 and 1
            ' while adding slot 2.
            ReDim Preserve o__CustomIcons(i_index)
            i__Count += 1
            o__CustomIcons(i_index) = _
                New clsCustomIcon( _
                    i_index, s_PrimarySig, m_Topic _
                )
        End If

        Item = o__CustomIcons(i_index)

    End Function

    ''' <summary>
    ''' Linear search that returns the first index whose primary or secondary signature equals
    ''' s_Signature, or -1. Matching the secondary signature lets the signature read back from an
    ''' exported file find the same entry.
    ''' </summary>
    Private Function f_Contains(ByVal s_Signature As String) As Integer

        f_Contains = -1

        For i_custom_icon As Integer = 0 To _
                i__Count - 1
            With o__CustomIcons(i_custom_icon)
                If .PrimarySig = s_Signature Then
                    f_Contains = i_custom_icon
                    Exit For
                End If
                If .SecondarySig = s_Signature Then
                    f_Contains = i_custom_icon
                    Exit For
                End If
            End With
        Next

    End Function

    ''' <summary>
    ''' The first line gives the entry count; when b_Extended is set, each entry's dump follows on
    ''' its own line, prefixed with its index, such as "0. ".
    ''' </summary>
    Friend Function Dump( _
            ByVal s_Prefix As String, _
            ByVal b_Extended As Boolean _
        ) As String
        Dump = Utilities.f_Format( _
                    "%1%Custom Icons cache: " & _
                    "%2% items", _
                            s_Prefix, _
                            i__Count.ToString _
                            )
        If b_Extended Then
            For i_custom_icon As Integer = 0 To _
                    i__Count - 1
                Dump = Dump & vbNewLine & _
                    o__CustomIcons(i_custom_icon). _
                        Dump(s_Prefix & _
                                    i_custom_icon. _
                                        ToString & _
                                            ". " _
                            )
            Next
        End If
    End Function

    Friend Sub Destroy()
        For i_custom_icon As Integer = 0 To _
                i__Count - 1
            o__CustomIcons(i_custom_icon).Destroy()
            o__CustomIcons(i_custom_icon) = Nothing
        Next
    End Sub

End Class

Friend Class clsCustomIcon
    ''' <summary>
    ''' Positional placeholders: %1% receives the temp folder and %2% receives CleanSig.
    ''' </summary>
    Private Const T_CustomPath As String = _
        "%1%Icon-%2%.png"
    Private Const E_GraphicType As _
        MmGraphicType = _
            CType(3, MmGraphicType)

    Private i__Index As Integer
    ''' <summary>
    ''' Stays empty until an export succeeds; IsLoaded reports whether it is set.
    ''' </summary>
    Private s__Path As String = ""
    Private s__PrimarySig As String = ""
    Private s__SecondarySig As String = ""
    Private s__CleanSig As String = ""

    Friend Sub New( _
            ByVal i_Index As Integer, _
            ByVal s_PrimarySig As String, _
            ByVal m_Topic As Topic _
        )
        i__Index = i_Index
        s__PrimarySig = s_PrimarySig
        ' With a Nothing topic the entry stays unloaded until a later Update supplies one.
        Update(m_Topic)

    End Sub

    ''' <summary>
    ''' Does nothing when m_Topic is Nothing or the path is already set, so once an export succeeds,
    ''' later calls are no-ops.
    ''' </summary>
    Friend Sub Update(ByVal m_Topic As Topic)
        If Not m_Topic Is Nothing Then
            If s__Path.Length = 0 Then
                Try
                    s__Path = Utilities.f_Format( _
                                T_CustomPath, _
                                        System.IO.Path. _
                                            GetTempPath, _
                                        CleanSig _
                                    )
                    ' An existing file at that path is reused rather than written again.
                    If Not File.Exists(s__Path) Then
                        m_Topic.Icons.GetCustomIcon( _
                            s__PrimarySig _
                        ).Save(s__Path, E_GraphicType)
                    End If
                    If s__SecondarySig.Length = 0 Then
                        s__SecondarySig = _
                            Utilities.m_MindManager.Utilities. _
                                GetCustomIconSignature(s__Path)
                    End If
                Catch ex As Exception
                    Utilities. _
                        p_HandleError( _
                            "In clsCustomIcons." & _
                                "Update()", _
                            "s__CustomPath=" & _
                                s__Path, _
                                ex _
                        )
                    ' Resetting the path keeps IsLoaded False and lets the next Update that has a
                    ' topic retry the export.
                    s__Path = ""
                End Try
            End If
        End If
    End Sub

    Friend ReadOnly Property IsLoaded() As Boolean
        Get
            IsLoaded = (s__Path.Length > 0)
        End Get
    End Property

    Friend ReadOnly Property PrimarySig() As String
        Get
            PrimarySig = s__PrimarySig
        End Get
    End Property

    Friend ReadOnly Property SecondarySig() As String
        Get
            SecondarySig = s__SecondarySig
        End Get
    End Property

    ''' <summary>
    ''' Derives the token used in the icon's file name from the primary signature, computed once and
    ''' then cached. The signature is Base64-decoded, and its bytes are written as hex from last to
    ''' first, skipping zero bytes at the end. Example: decoded bytes 01 AB 00 00 give "AB1",
    ''' because Hex drops leading zeros. If decoding throws, the raw signature with directory
    ''' separators removed is used instead.
    ''' </summary>
    Friend ReadOnly Property CleanSig() As String
        Get
            If s__CleanSig.Length = 0 Then
                Dim i_DecodedLength As Integer
                Dim u_DecodedBytes(64) As Byte

                Try
                    Utilities.m_MindManager. _
                        Utilities.Base64ToBinary( _
                            u_DecodedBytes, _
                            i_DecodedLength, _
                            s__PrimarySig _
                            )
                    While i_DecodedLength > 0
                        i_DecodedLength -= 1
                        ' Once any byte has been appended, every remaining byte is kept; before
                        ' that, zero bytes are skipped except byte 0, which is always appended.
                        If (s__CleanSig.Length > 0) Or _
                                    (u_DecodedBytes _
                                        (i_DecodedLength) <> _
                                            0) Or _
                                    (i_DecodedLength <= 0) _
                                        Then
                            s__CleanSig = _
                                s__CleanSig & _
                                    Hex(u_DecodedBytes( _
                                            i_DecodedLength _
                                            ))
                        End If
                    End While
                Catch ex As Exception
                    s__CleanSig = _
                        s__PrimarySig. _
                            Replace( _
                                IO.Path. _
                                    DirectorySeparatorChar, _
                                    "" _
                                    ). _
                            Replace( _
                                IO.Path. _
                                    AltDirectorySeparatorChar, _
                                    "" _
                                    )
                End Try
            End If
            CleanSig = s__CleanSig
        End Get
    End Property

    Friend ReadOnly Property Path() As String
        Get
            Path = s__Path
        End Get
    End Property

    ''' <summary>
    ''' Labelled diagnostic text of the four stored strings, each led by s_Prefix. It reads the
    ''' fields directly, so CleanSig is not computed here and shows empty if it was never read.
    ''' </summary>
    Friend Function Dump( _
            ByVal s_Prefix As String _
        ) As String
        Dump = Utilities.f_Format( _
                    "%1%Custom Icon" & _
                    "%n%" & _
                    "%1% PrimarySig=" & _
                        "<%2%>" & _
                    "%n%" & _
                    "%1% SecondarySig=" & _
                        "<%3%>" & _
                    "%n%" & _
                    "%1% CleanSig=" & _
                        "<%4%>" & _
                    "%n%" & _
                    "%1% Path=" & _
                        "<%5%>", _
                    s_Prefix, _
                    s__PrimarySig, _
                    s__SecondarySig, _
                    s__CleanSig, _
                    s__Path _
                )
    End Function

    Friend Sub Destroy()
    End Sub
End Class
