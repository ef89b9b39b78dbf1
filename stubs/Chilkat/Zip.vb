' Stand-in for the Chilkat zip component (Chilkat.Zip, Chilkat.StringArray), which can't be had here.
' It does the real zip work over System.IO.Compression. It knows no unlock code: UnlockComponent answers False,
' and the zip calls work all the same, as they do for a caller of the library that has no code.
Imports System.IO
Imports System.IO.Compression

Namespace Chilkat

    Public Class Zip
        Private m_sZipPath As String
        Private m_lFiles As New List(Of String())

        Public Function UnlockComponent(ByVal unlockCode As String) As Boolean
            Return False
        End Function

        ' Paths reach here with "\" from the callers; on Linux they are mapped to the local separator.
        Private Shared Function LocalPath(ByVal sPath As String) As String
            Return sPath.Replace("\"c, Path.DirectorySeparatorChar)
        End Function

        Public Function OpenZip(ByVal zipPath As String) As Boolean
            m_sZipPath = LocalPath(zipPath)
            Return File.Exists(m_sZipPath)
        End Function

        ' Extracts every entry under dirPath, overwriting files, and returns the number of files written (-1 on failure).
        Public Function Unzip(ByVal dirPath As String) As Integer
            Dim n As Integer = 0
            Try
                Using archive As ZipArchive = ZipFile.OpenRead(m_sZipPath)
                    For Each entry As ZipArchiveEntry In archive.Entries
                        Dim target As String = Path.Combine(LocalPath(dirPath), LocalPath(entry.FullName))
                        If entry.Name = "" Then
                            Directory.CreateDirectory(target)
                        Else
                            Directory.CreateDirectory(Path.GetDirectoryName(target))
                            entry.ExtractToFile(target, True)
                            n += 1
                        End If
                    Next
                End Using
            Catch ex As Exception
                Return -1
            End Try
            Return n
        End Function

        Public Function Extract(ByVal dirPath As String) As Boolean
            Return Unzip(dirPath) >= 0
        End Function

        Public Sub CloseZip()
            m_sZipPath = Nothing
            m_lFiles.Clear()
        End Sub

        Public Function NewZip(ByVal zipPath As String) As Boolean
            CloseZip()
            m_sZipPath = LocalPath(zipPath)
            Return True
        End Function

        ' Adds the files that fit the pattern ("dir\*"), entries named relative to the pattern's folder.
        Public Function AppendFiles(ByVal filePattern As String, ByVal recurse As Boolean) As Boolean
            Dim sPattern As String = LocalPath(filePattern)
            Dim sDir As String = Path.GetDirectoryName(sPattern)
            If Not Directory.Exists(sDir) Then Return False
            Dim opt As SearchOption = If(recurse, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)
            For Each f As String In Directory.GetFiles(sDir, Path.GetFileName(sPattern), opt)
                m_lFiles.Add(New String() {f, f.Substring(sDir.Length).TrimStart(Path.DirectorySeparatorChar).Replace(Path.DirectorySeparatorChar, "/"c)})
            Next
            Return True
        End Function

        Public Function WriteZipAndClose() As Boolean
            Try
                If File.Exists(m_sZipPath) Then File.Delete(m_sZipPath)
                Using archive As ZipArchive = ZipFile.Open(m_sZipPath, ZipArchiveMode.Create)
                    For Each f As String() In m_lFiles
                        archive.CreateEntryFromFile(f(0), f(1))
                    Next
                End Using
                Return True
            Catch ex As Exception
                Return False
            Finally
                CloseZip()
            End Try
        End Function
    End Class

    ' The callers make one beside each Zip and use no member of it.
    Public Class StringArray
    End Class

End Namespace
