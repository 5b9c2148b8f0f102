Imports System.IO

''' <summary>
''' Named sets of branches that are added to the map, kept per type ("categorization" or
''' "refinement"). A set's branches are held as text, one branch a line.
''' </summary>
Module mdlBranchSets

    Private Class BranchSet
        Public Name As String
        Public Branches As String
    End Class

    Private branchsets As New Dictionary(Of String, List(Of BranchSet))

    Private Function BranchSetList(ByVal branchtype As String) As List(Of BranchSet)
        If Not branchsets.ContainsKey(branchtype) Then branchsets.Add(branchtype, New List(Of BranchSet))
        Return branchsets(branchtype)
    End Function

    Private Function BranchSetFind(ByVal branchtype As String, ByVal i As Integer) As BranchSet
        Dim sets As List(Of BranchSet) = BranchSetList(branchtype)
        If i < 0 Or i >= sets.Count Then Return New BranchSet With {.Name = "", .Branches = ""}
        Return sets(i)
    End Function

    Public Function BranchSetCount(ByVal branchtype As String) As Integer
        Return BranchSetList(branchtype).Count
    End Function

    ''' <summary>
    ''' The name of set i; "" when there is no such set.
    ''' </summary>
    Public Function BranchSetRead(ByVal branchtype As String, ByVal i As Integer) As String
        Return BranchSetFind(branchtype, i).Name
    End Function

    ''' <summary>
    ''' The branches of set i, one a line; "" when there is no such set.
    ''' </summary>
    Public Function BranchesRead(ByVal branchtype As String, ByVal i As Integer) As String
        Return BranchSetFind(branchtype, i).Branches
    End Function

    ''' <summary>
    ''' Inserts a set at position i, or at the end when i lies past it.
    ''' </summary>
    Public Sub BranchSetCreate(ByVal branchtype As String, ByVal i As Integer, ByVal name As String, ByVal branches As String)
        Dim sets As List(Of BranchSet) = BranchSetList(branchtype)
        sets.Insert(Math.Max(0, Math.Min(i, sets.Count)), New BranchSet With {.Name = name, .Branches = branches})
    End Sub

    Public Sub BranchSetUpdate(ByVal branchtype As String, ByVal i As Integer, ByVal name As String)
        BranchSetFind(branchtype, i).Name = name
    End Sub

    Public Sub BranchesUpdate(ByVal branchtype As String, ByVal i As Integer, ByVal branches As String)
        BranchSetFind(branchtype, i).Branches = branches
    End Sub

    Public Sub BranchSetDelete(ByVal branchtype As String, ByVal i As Integer)
        Dim sets As List(Of BranchSet) = BranchSetList(branchtype)
        If i >= 0 And i < sets.Count Then sets.RemoveAt(i)
    End Sub

    ''' <summary>
    ''' Replaces all sets by those of an XML file: &lt;branches&gt; holding &lt;set type name&gt;
    ''' elements, each with one &lt;branch&gt; element a branch. A missing file changes nothing.
    ''' </summary>
    Public Sub BranchesLoad(ByVal filename As String)
        Dim xset As XElement
        Dim lines As New List(Of String)

        If Not File.Exists(filename) Then Exit Sub
        Dim xroot As XElement = XDocument.Load(filename).Root
        branchsets.Clear()
        For Each xset In xroot.Elements("set")
            lines.Clear()
            For Each xbranch As XElement In xset.Elements("branch")
                lines.Add(xbranch.Value)
            Next
            BranchSetCreate(If(xset.@type, ""), Integer.MaxValue, If(xset.@name, ""), String.Join(vbCrLf, lines))
        Next
    End Sub

    ''' <summary>
    ''' Writes all sets; blank lines are left out and each branch is trimmed.
    ''' </summary>
    Public Sub BranchesSave(ByVal filename As String)
        Dim xroot As New XElement("branches")
        Dim xset As XElement
        Dim line As String

        For Each branchtype As String In branchsets.Keys
            For Each bset As BranchSet In branchsets(branchtype)
                xset = New XElement("set", New XAttribute("type", branchtype), New XAttribute("name", bset.Name))
                For Each line In Split(Replace(bset.Branches, vbCr, ""), vbLf)
                    If Trim(line) <> "" Then xset.Add(New XElement("branch", Trim(line)))
                Next
                xroot.Add(xset)
            Next
        Next
        xroot.Save(filename)
    End Sub

End Module
