' Stand-in for Resco.IO (the zip archive of the Resco mobile controls): ZipArchive and
' ZipArchiveMode as cls_SettingsDB calls them for the card icons, handing on to
' System.IO.Compression. Called members only.
Imports System.IO.Compression

Namespace Resco.IO

    ''' <summary>
    ''' Open reads an existing archive (and adds to it); Create starts a new one.
    ''' </summary>
    Public Enum ZipArchiveMode
        Open = 0
        Create = 1
    End Enum

    ''' <summary>
    ''' A zip file. Folders in the archive are given with backslashes, "\" being the root; the
    ''' entries are stored with "/" as zip files do. Close writes the archive.
    ''' </summary>
    Public Class ZipArchive

#Region " Declarations "
        Private strFile As String
        Private fsShare As Global.System.IO.FileShare
        Private stmZip As Global.System.IO.FileStream
        Private zipInner As Global.System.IO.Compression.ZipArchive
#End Region

#Region " Constructor "
        Public Sub New(ByVal fileName As String, ByVal mode As ZipArchiveMode, ByVal share As Global.System.IO.FileShare)
            strFile = LocalPath(fileName)
            fsShare = share
            If mode = ZipArchiveMode.Create Then
                stmZip = New Global.System.IO.FileStream(strFile, Global.System.IO.FileMode.Create, Global.System.IO.FileAccess.ReadWrite, fsShare)
                zipInner = New Global.System.IO.Compression.ZipArchive(stmZip, Global.System.IO.Compression.ZipArchiveMode.Create)
            Else
                stmZip = New Global.System.IO.FileStream(strFile, Global.System.IO.FileMode.Open, Global.System.IO.FileAccess.Read, fsShare)
                zipInner = New Global.System.IO.Compression.ZipArchive(stmZip, Global.System.IO.Compression.ZipArchiveMode.Read)
            End If
        End Sub
#End Region

#Region " Helpers "
        ''' <summary>
        ''' A path of the program (backslashes) as this system writes it.
        ''' </summary>
        Private Shared Function LocalPath(ByVal strPath As String) As String
            Return strPath.Replace("\"c, Global.System.IO.Path.DirectorySeparatorChar)
        End Function

        ''' <summary>
        ''' The entry name prefix of a folder in the archive: "\" gives "", "\icons\" gives "icons/".
        ''' </summary>
        Private Shared Function EntryPrefix(ByVal strFolder As String) As String
            Dim strPrefix As String = strFolder.Replace("\"c, "/"c).Trim("/"c)
            If strPrefix = "" Then Return ""
            Return strPrefix & "/"
        End Function
#End Region

#Region " Methods "
        ''' <summary>
        ''' Adds the files of srcDir (and of its subfolders when recurse is set) under the folder
        ''' folderInZip; an entry of the same name is replaced. The last argument is not used (the
        ''' callers pass Nothing).
        ''' </summary>
        Public Sub Add(ByVal srcDir As String, ByVal folderInZip As String, ByVal recurse As Boolean, ByVal options As Object)
            ' An archive opened for reading is reopened for changes.
            If zipInner.Mode = Global.System.IO.Compression.ZipArchiveMode.Read Then
                zipInner.Dispose()
                stmZip.Dispose()
                stmZip = New Global.System.IO.FileStream(strFile, Global.System.IO.FileMode.Open, Global.System.IO.FileAccess.ReadWrite, fsShare)
                zipInner = New Global.System.IO.Compression.ZipArchive(stmZip, Global.System.IO.Compression.ZipArchiveMode.Update)
            End If

            Dim strDir As String = Global.System.IO.Path.GetFullPath(LocalPath(srcDir))
            If Not strDir.EndsWith(Global.System.IO.Path.DirectorySeparatorChar) Then strDir &= Global.System.IO.Path.DirectorySeparatorChar
            Dim soSearch As Global.System.IO.SearchOption = Global.System.IO.SearchOption.TopDirectoryOnly
            If recurse Then soSearch = Global.System.IO.SearchOption.AllDirectories
            Dim strPrefix As String = EntryPrefix(folderInZip)

            For Each strSource As String In Global.System.IO.Directory.GetFiles(strDir, "*", soSearch)
                Dim strEntry As String = strPrefix & strSource.Substring(strDir.Length).Replace(Global.System.IO.Path.DirectorySeparatorChar, "/"c)
                If zipInner.Mode = Global.System.IO.Compression.ZipArchiveMode.Update Then
                    Dim zeOld As ZipArchiveEntry = zipInner.GetEntry(strEntry)
                    If zeOld IsNot Nothing Then zeOld.Delete()
                End If
                zipInner.CreateEntryFromFile(strSource, strEntry)
            Next
        End Sub

        ''' <summary>
        ''' Writes the files under the folder folderInZip into destDir (keeping their subfolders),
        ''' replacing files of the same name. The last argument is not used (the callers pass
        ''' Nothing).
        ''' </summary>
        Public Sub Extract(ByVal folderInZip As String, ByVal destDir As String, ByVal options As Object)
            Dim strDest As String = LocalPath(destDir)
            Dim strPrefix As String = EntryPrefix(folderInZip)
            For Each zeEntry As ZipArchiveEntry In zipInner.Entries
                Dim strName As String = zeEntry.FullName.Replace("\"c, "/"c)
                If strName.StartsWith(strPrefix) AndAlso Not strName.EndsWith("/") Then
                    Dim strTarget As String = Global.System.IO.Path.Combine(strDest, strName.Substring(strPrefix.Length).Replace("/"c, Global.System.IO.Path.DirectorySeparatorChar))
                    Global.System.IO.Directory.CreateDirectory(Global.System.IO.Path.GetDirectoryName(strTarget))
                    zeEntry.ExtractToFile(strTarget, True)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Writes the archive and closes the file.
        ''' </summary>
        Public Sub Close()
            If zipInner IsNot Nothing Then zipInner.Dispose()
            If stmZip IsNot Nothing Then stmZip.Dispose()
            zipInner = Nothing
            stmZip = Nothing
        End Sub
#End Region

    End Class

End Namespace
