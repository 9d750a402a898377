' Stand-in for the host's Teamcenter connection. The Teamcenter server is a folder of
' <ItemID>/<RevID>/<dataset files>, and the PDM cache is a folder of its own.
Imports System.IO

Namespace SolidEdgeFramework_PBU

    Public Class SolidEdgeTCE
        Private ReadOnly m_CheckedOut As New List(Of String)

        Public Property TeamCenterMode As Boolean
        Public Property ServerFolder As String
        Public Property CachePath As String

        Public Sub GetTeamCenterMode(ByRef Mode As Boolean)
            Mode = TeamCenterMode
        End Sub

        Public Sub GetPDMCachePath(ByRef Path As String)
            Path = CachePath
        End Sub

        ''' <summary>
        ''' The item and revision whose server folder holds a file of this name.
        ''' </summary>
        Public Sub GetDocumentUID(ByVal FileName As String, ByRef ItemID As String, ByRef RevID As String)
            For Each ItemFolder As String In Directory.GetDirectories(ServerFolder)
                For Each RevFolder As String In Directory.GetDirectories(ItemFolder)
                    If File.Exists(Path.Combine(RevFolder, NameOnly(FileName))) Then
                        ItemID = Path.GetFileName(ItemFolder)
                        RevID = Path.GetFileName(RevFolder)
                        Return
                    End If
                Next
            Next
        End Sub

        Public Sub GetDatasetNameFromCookie(ByVal Cookie As String, ByRef DatasetName As String)
            DatasetName = Path.GetFileNameWithoutExtension(NameOnly(Cookie))
        End Sub

        Public Sub GetListOfFilesFromTeamcenterServer(ByVal ItemID As String, ByVal RevID As String, ByRef ListOfFiles As Object, ByRef NumberOfFiles As Long)
            Dim Files As String() = Directory.GetFiles(Path.Combine(ServerFolder, ItemID, RevID))
            For ii As Integer = 0 To Files.Length - 1
                Files(ii) = Path.GetFileName(Files(ii))
            Next
            ListOfFiles = Files
            NumberOfFiles = Files.Length
        End Sub

        ''' <summary>
        ''' Copies the dataset file into the cache and, with CheckOut, marks it checked out.
        ''' </summary>
        Public Sub CheckOutDocumentsFromTeamCenterServer(ByVal ItemID As String, ByVal RevID As String, ByVal CheckOut As Boolean, ByVal FileName As String, ByVal Level As DocumentDownloadLevel)
            File.Copy(Path.Combine(ServerFolder, ItemID, RevID, FileName), Path.Combine(CachePath, FileName), True)
            If CheckOut Then m_CheckedOut.Add(FileName.ToLower)
        End Sub

        Public Function IsTeamCenterFileCheckedOut(ByVal FullFileName As String) As Boolean
            Return m_CheckedOut.Contains(NameOnly(FullFileName).ToLower)
        End Function

        ''' <summary>
        ''' The host names files with '\', so the name is what follows the last '\' or '/'.
        ''' </summary>
        Private Shared Function NameOnly(ByVal FullName As String) As String
            Return FullName.Substring(FullName.LastIndexOfAny({"\"c, "/"c}) + 1)
        End Function
    End Class

End Namespace
