' Builds zip archives with the Ionic.Zip library, using one shared archive object that the Add
' methods fill and SaveZip writes to disk. Every public method returns an error message instead of
' throwing: an empty string means success, and a missing source file gives "File Not Found". DoZip
' runs the whole path: it starts a fresh archive, adds each file at the root, raises DoneWithFile
' after each one, then saves. Callers who use the Add methods directly must call SaveZip
' afterwards to get a file.
Option Explicit On

Public Class clsIonicZip

    ''' <summary>
    ''' Raised once per added file with its 1-based position, so three files give counts 1, 2 and 3.
    ''' </summary>
    Public Event DoneWithFile(ByVal iFileCount As Integer, ByVal strFileName As String)

    Private m_oZip As New Ionic.Zip.ZipFile

    Public Function DoZip(ByVal sFullPathFilesToZip() As String, ByVal sDestinationZipFile As String) As String
        Dim sFileToZip As String = ""
        Dim strError As String = ""
        ' Each call zips only its own files, whatever an earlier call left in the archive.
        m_oZip = New Ionic.Zip.ZipFile
        Try
            Dim iCount As Integer = 0
            For Each sFileToZip In sFullPathFilesToZip
                iCount += 1
                strError = AddFileNoPath(sFileToZip)
                ' Stops at the first bad file without saving. Entries already added stay in the
                ' archive object until the next call.
                If strError <> "" Then
                    Return strError
                Else
                    RaiseEvent DoneWithFile(iCount, sFileToZip)
                End If
            Next
            ' Reached only when every file was added. An empty array skips the loop and saves an
            ' archive with no entries.
            strError = SaveZip(sDestinationZipFile)
            DoZip = strError
        Catch ex As Exception
            DoZip = ex.Message
        End Try
    End Function

    Public Function AddFileSpecificPath(ByVal sFullPathFileToZip As String, ByVal sDirectoryPathInArchiveIfAny As String) As String
        If System.IO.File.Exists(sFullPathFileToZip) = True Then
            Try
                ' The entry is stored under the given folder inside the archive rather than under
                ' its source folders.
                m_oZip.AddFile(sFullPathFileToZip, sDirectoryPathInArchiveIfAny)
                AddFileSpecificPath = ""
            Catch ex As Exception
                AddFileSpecificPath = ex.Message
            End Try
        Else
            Return "File Not Found"
        End If
    End Function

    Public Function AddFileNoPath(ByVal sFullPathFileToZip As String) As String
        If System.IO.File.Exists(sFullPathFileToZip) = True Then
            Try
                ' The empty folder puts the entry at the archive root, dropping its source
                ' folders.
                m_oZip.AddFile(sFullPathFileToZip, "")
                AddFileNoPath = ""
            Catch ex As Exception
                AddFileNoPath = ex.Message
            End Try
        Else
            Return "File Not Found"
        End If
    End Function

    Public Function AddFileOriginalPath(ByVal sFullPathFileToZip As String) As String
        If System.IO.File.Exists(sFullPathFileToZip) = True Then
            Try
                ' With no folder given, the entry keeps the file's own directory path.
                m_oZip.AddFile(sFullPathFileToZip)
                AddFileOriginalPath = ""
            Catch ex As Exception
                AddFileOriginalPath = ex.Message
            End Try
        Else
            Return "File Not Found"
        End If
    End Function

    Public Function SaveZip(ByVal sDestinationZipFile As String) As String
        Try
            ' The reset below runs only after a successful save, so a failed save keeps the
            ' entries for a retry.
            m_oZip.Save(sDestinationZipFile)
            ' A saved archive keeps its entries, so the next one starts from a new, empty archive.
            m_oZip = New Ionic.Zip.ZipFile
            SaveZip = ""
        Catch ex As Exception
            SaveZip = ex.Message
        End Try
    End Function

End Class
