Imports System.IO

''' <summary>
''' The list of predefined challenges, held as text with one challenge a line. Its files hold the
''' same text.
''' </summary>
Module mdlChallenges

    Private challenges As String = ""

    Public Sub ChallengesImport(ByVal filename As String)
        challenges = File.ReadAllText(filename)
    End Sub

    Public Sub ChallengesExport(ByVal filename As String)
        File.WriteAllText(filename, challenges)
    End Sub

    Public Function ChallengesGet() As String
        Return challenges
    End Function

    Public Sub ChallengesSet(ByVal text As String)
        challenges = text
    End Sub

End Module
