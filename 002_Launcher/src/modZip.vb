' Counts the entries in a zip archive by reading its entry headers one after another.
Imports ICSharpCode.SharpZipLib.Zip

Module modZip

    Public Function countsNumberOfFilesInZip(ByVal zipFileName As String) As Long
        Try

            Dim z As Integer
            Dim s As New ZipInputStream(New IO.FileStream(zipFileName, IO.FileMode.Open, IO.FileAccess.Read))
            Dim curF As ZipEntry = s.GetNextEntry
            While Not curF Is Nothing
                z += 1
                ' A read error on a later entry ends the count with the entries seen so far. If
                ' the file cannot be opened, the error is logged and the function returns 0.
                Try
                    curF = s.GetNextEntry
                Catch
                    curF = Nothing
                End Try
            End While
            Return z

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
        Return Nothing

    End Function


End Module
