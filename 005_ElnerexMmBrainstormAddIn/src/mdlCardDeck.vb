Imports System.IO

''' <summary>
''' The deck of inspiration cards. CardSelect picks the cards of one type and mode; the Card
''' functions then step through that selection and act on its current card. Image and Word cards
''' come in random order, Regular cards in deck order.
''' </summary>
Module mdlCardDeck

    ''' <summary>
    ''' Mode is "Challenge" or "Ideas", Type is "Image", "Regular" or "Word". Image names a file,
    ''' as a full path or in the card image folder.
    ''' </summary>
    Public Structure Card
        Public Text As String
        Public Word As String
        Public Image As String
        Public BackText As String
        Public Mode As String
        Public Type As String
        Public Favorite As Boolean
    End Structure

    ''' <summary>
    ''' The card that frmEditCard edits.
    ''' </summary>
    Public gcard As Card

    Private deck As New List(Of Card)
    ' Deck indices of the selected cards, in the order they are shown.
    Private selection As New List(Of Integer)
    ' Position of the current card in selection; -1 before the first card is turned.
    Private position As Integer = -1

    Public Sub CardInitNew(ByRef c As Card)
        c.Text = ""
        c.Word = ""
        c.Image = ""
        c.BackText = ""
        c.Mode = ""
        c.Type = ""
        c.Favorite = False
    End Sub

    Public Sub CardSelect(ByVal cardtype As String, ByVal cardmode As String)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        selection.Clear()
        position = -1
        For i = 0 To deck.Count - 1
            If deck(i).Type = cardtype And deck(i).Mode = cardmode Then selection.Add(i)
        Next
        If cardtype <> "Regular" Then
            For i = selection.Count - 1 To 1 Step -1
                j = CInt(Int(Rnd() * (i + 1)))
                k = selection(i)
                selection(i) = selection(j)
                selection(j) = k
            Next
        End If
    End Sub

    ''' <summary>
    ''' Moves to the next card, or with onlyfavorites to the next favourite, wrapping round. An
    ''' empty selection, or no favourite, gives a blank card and leaves the position.
    ''' </summary>
    Public Function CardGetNext(ByVal onlyfavorites As Boolean) As Card
        Return CardStep(1, onlyfavorites)
    End Function

    Public Function CardGetPrevious(ByVal onlyfavorites As Boolean) As Card
        Return CardStep(-1, onlyfavorites)
    End Function

    Private Function CardStep(ByVal direction As Integer, ByVal onlyfavorites As Boolean) As Card
        Dim c As Card = Nothing
        Dim i As Integer
        Dim p As Integer = position

        CardInitNew(c)
        ' Before the first card, a step back starts from the end.
        If p < 0 And direction < 0 Then p = selection.Count
        For i = 1 To selection.Count
            p = (p + direction + selection.Count) Mod selection.Count
            If Not onlyfavorites Or deck(selection(p)).Favorite Then
                position = p
                CardRead(c)
                Exit For
            End If
        Next
        Return c
    End Function

    ''' <summary>
    ''' Copies the current card into c; c is left as it is when there is none.
    ''' </summary>
    Public Sub CardRead(ByRef c As Card)
        If position >= 0 Then c = deck(selection(position))
    End Sub

    ''' <summary>
    ''' Adds c to the deck, and to the selection right after the current card, which it becomes.
    ''' </summary>
    Public Sub CardCreate(ByVal c As Card)
        deck.Add(c)
        position = position + 1
        selection.Insert(position, deck.Count - 1)
    End Sub

    Public Sub CardUpdate(ByVal c As Card)
        If position >= 0 Then deck(selection(position)) = c
    End Sub

    ''' <summary>
    ''' Removes the current card. The position then lies on the card after it, so a step back
    ''' reaches the card before it.
    ''' </summary>
    Public Sub CardDelete()
        Dim i As Integer
        Dim removed As Integer

        If position < 0 Then Exit Sub
        removed = selection(position)
        deck.RemoveAt(removed)
        selection.RemoveAt(position)
        For i = 0 To selection.Count - 1
            If selection(i) > removed Then selection(i) = selection(i) - 1
        Next
    End Sub

    Public Function HasFavorites() As Boolean
        Dim i As Integer
        For Each i In selection
            If deck(i).Favorite Then Return True
        Next
        Return False
    End Function

    Public Function IsFavorite() As Boolean
        Return position >= 0 AndAlso deck(selection(position)).Favorite
    End Function

    ''' <summary>
    ''' Stars or unstars the current card. The deck is marked as changed, so the star is saved.
    ''' </summary>
    Public Sub StoreFavorite(ByVal favorite As Boolean)
        Dim c As Card
        If position < 0 Then Exit Sub
        c = deck(selection(position))
        c.Favorite = favorite
        deck(selection(position)) = c
        deckchanged = True
    End Sub

    Public Sub DeckClear()
        deck.Clear()
        selection.Clear()
        position = -1
    End Sub

    ''' <summary>
    ''' Replaces the deck by the cards of an XML deck file: &lt;deck&gt; holding one &lt;card&gt;
    ''' element a card, its fields as attributes (mode, type, text, word, image, backtext,
    ''' favorite). A file that can't be read leaves the deck as it was. Call CardSelect afterwards.
    ''' </summary>
    Public Sub DeckLoad(ByVal filename As String)
        Dim c As Card = Nothing
        Dim xcard As XElement
        Dim xdeck As XDocument = XDocument.Load(filename)

        DeckClear()
        For Each xcard In xdeck.Root.Elements("card")
            c.Mode = If(xcard.@mode, "")
            c.Type = If(xcard.@type, "")
            c.Text = If(xcard.@text, "")
            c.Word = If(xcard.@word, "")
            c.Image = If(xcard.@image, "")
            c.BackText = If(xcard.@backtext, "")
            c.Favorite = (xcard.@favorite = "true")
            deck.Add(c)
        Next
    End Sub

    Public Sub DeckSave(ByVal filename As String)
        Dim xdeck As New XElement("deck")
        Dim c As Card

        For Each c In deck
            xdeck.Add(New XElement("card", _
                New XAttribute("mode", c.Mode), New XAttribute("type", c.Type), _
                New XAttribute("text", c.Text), New XAttribute("word", c.Word), _
                New XAttribute("image", c.Image), New XAttribute("backtext", c.BackText), _
                New XAttribute("favorite", If(c.Favorite, "true", "false"))))
        Next
        xdeck.Save(filename)
    End Sub

    ''' <summary>
    ''' Adds the cards of a tab-separated text file, as a spreadsheet saves it: one card a line,
    ''' with the columns mode, type, text, word, image and back text. Missing columns stay blank.
    ''' </summary>
    Public Sub DeckLoadTxt(ByVal filename As String)
        Dim line As String
        Dim cols() As String
        Dim c As Card = Nothing

        For Each line In File.ReadAllLines(filename)
            If Trim(line) <> "" Then
                cols = Split(line & New String(ControlChars.Tab, 5), vbTab)
                CardInitNew(c)
                c.Mode = Trim(cols(0))
                c.Type = Trim(cols(1))
                c.Text = cols(2)
                c.Word = cols(3)
                c.Image = cols(4)
                c.BackText = cols(5)
                deck.Add(c)
            End If
        Next
    End Sub

End Module
