Imports System.Collections.Specialized
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Checksums
Imports App


Namespace PelmeLin.TortaliaSoftware.SharpZipWrapper


    ''' <summary>Helper class in managing Zip files</summary>
    Public Class ZipHelper
        Implements IZipArchiver

        ''' <summary>Recursively adds files to a zip file, optionally using a password</summary>
        ''' <returns>true for success, false otherwise</returns>
        Public Function AddFilesToZip(ByVal zipFilename As String, ByVal sourceFolder As String,
                                      ByVal fileMask As String, ByVal recursive As Boolean, ByVal password As String) As Boolean Implements IZipArchiver.AddFilesToZip

            ' Any exception, including a missing source folder or a wrong password, becomes False.
            Try

                AddFilesToZipImplementation(zipFilename, sourceFolder, fileMask, recursive, password)

            Catch
                Return False
            End Try

            Return True

        End Function

        ''' <summary>Extracts files from a zip to a folder, optionally using a password</summary>
        ''' <returns>false on error</returns>
        Public Function ExtractFilesFromZip(ByVal zipFilename As String,
                                            ByVal destFolder As String,
                                            ByVal password As String) As Boolean Implements IZipArchiver.ExtractFilesFromZip

            Try

                ' Existing files in destFolder are always overwritten.
                ExtractFilesFromZipImplementation(zipFilename, destFolder, password, True)

            Catch
                Return False
            End Try

            Return True

        End Function

#Region "Implementation"

        ''' <summary>
        ''' One Crc32 is shared by the instance and reset per entry, so entries must be written one
        ''' at a time.
        ''' </summary>
        Private ReadOnly digester As New Crc32

        ''' <summary>
        ''' Recursively adds files to a zip file.
        ''' </summary>
        ''' <param name="zipFilename">path</param>
        ''' <param name="sourceFolder">source</param>
        ''' <param name="fileMask">i.e. *.txt</param>
        ''' <param name="recursive">true to also traverse subdirectories</param>
        Private Sub AddFilesToZipImplementation(ByVal zipFilename As String,
                                                ByVal sourceFolder As String,
                                                ByVal fileMask As String,
                                                ByVal recursive As Boolean,
                                                ByVal password As String)

            If Not IO.Directory.Exists(sourceFolder) Then
                Throw New ArgumentException("The source folder does not exist", "sourceFolder")
            End If

            ' Adding to an existing or new zip?
            Dim existingZipInStream As ZipInputStream = Nothing

            If IO.File.Exists(zipFilename) Then
                existingZipInStream = New ZipInputStream(New IO.FileStream(zipFilename, IO.FileMode.Open))
                existingZipInStream.Password = password
            End If

            ' Create a new zip on disk
            Dim tempFilename As String = IO.Path.GetTempFileName()
            Dim tempStream As IO.FileStream = Nothing

            Try
                ' GetTempFileName has already created an empty file, so OpenOrCreate opens it.
                ' FileShare.None keeps others out while it is written.
                tempStream = New IO.FileStream(tempFilename, IO.FileMode.OpenOrCreate, IO.FileAccess.Write, IO.FileShare.None)

                Using outStream As ZipOutputStream = New ZipOutputStream(tempStream)
                    outStream.Password = password           ' may be null (no password)
                    outStream.SetLevel(6)

                    ' Add new files
                    AddFilesToStream(existingZipInStream, sourceFolder, fileMask, outStream, recursive)

                    ' Finish writes the central directory. Without it the temporary file is not a
                    ' complete zip.
                    outStream.Finish()
                    outStream.Close()
                End Using

                tempStream.Close()

                ' Must dispose before copying files
                If Not existingZipInStream Is Nothing Then
                    ' The original zip is still open here and must be closed before it can be
                    ' deleted.
                    existingZipInStream.Close()
                End If

                ' Everything up to this point writes only the temporary file. A failure earlier
                ' leaves the original zip in place.
                If IO.File.Exists(zipFilename) Then
                    IO.File.Delete(zipFilename)
                End If

                IO.File.Copy(tempFilename, zipFilename)
                IO.File.Delete(tempFilename)

            Finally
                ' This runs on success and failure alike and removes the temporary file if it is
                ' still there.
                If Not tempStream Is Nothing Then tempStream.Close()

                If Not existingZipInStream Is Nothing Then existingZipInStream.Close()

                If IO.File.Exists(tempFilename) Then
                    IO.File.Delete(tempFilename)
                End If
            End Try

        End Sub

        Private Sub AddFilesToStream(ByVal existingZipInStream As ZipInputStream, ByVal sourceFolder As String,
                                     ByVal fileMask As String,
                                     ByVal outStream As ZipOutputStream,
                                     ByVal recursive As Boolean)

            ' Make a list of filenames already used.
            Dim namesAlreadyUsed As StringCollection = New StringCollection()
            Dim fileFullPaths As String() = GetFileArray(sourceFolder, fileMask, recursive)

            For Each filePath As String In fileFullPaths
                AddFileIfDoesNotExist(sourceFolder, filePath, outStream)
                ' Names are cleaned exactly as in AddFileIfDoesNotExist, so they match the entry
                ' names written. The compare is case-sensitive, so "A.txt" and "a.txt" both
                ' survive.
                namesAlreadyUsed.Add(ZipEntry.CleanName(CleanFilename(GetRelativePath(sourceFolder, filePath))))
            Next

            ' Add existing files that were not added
            If Not existingZipInStream Is Nothing Then
                Dim entry As ZipEntry = existingZipInStream.GetNextEntry()

                Do While Not entry Is Nothing
                    ' An existing entry whose name matches a file just added is dropped, so the
                    ' file on disk wins. Every other entry is read with the same password and
                    ' re-compressed into the new archive.
                    If Not namesAlreadyUsed.Contains(entry.Name) Then
                        Dim newEntry As ZipEntry = New ZipEntry(entry.Name)
                        ' The existing entry keeps its original time and size.
                        newEntry.DateTime = entry.DateTime
                        newEntry.Size = entry.Size

                        AddEntry(outStream, newEntry, existingZipInStream)
                    End If

                    entry = existingZipInStream.GetNextEntry()
                Loop
            End If

        End Sub

        ''' <summary>
        ''' Adds a file to the zip stream
        ''' </summary>
        Private Sub AddFileIfDoesNotExist(ByVal sourceFolder As String,
                                          ByVal absoluteFilePath As String,
                                          ByVal outStream As ZipOutputStream)

            Using fs As IO.FileStream = IO.File.OpenRead(absoluteFilePath)

                ' CleanName turns the relative path into a zip name such as "a/b.txt". This must
                ' stay in step with the name recorded in AddFilesToStream.
                Dim newEntry As ZipEntry = New ZipEntry(ZipEntry.CleanName(CleanFilename(GetRelativePath(sourceFolder, absoluteFilePath))))

                ' The entry gets the time of packing, not the file's last write time.
                newEntry.DateTime = System.DateTime.Now
                newEntry.Size = fs.Length

                AddEntry(outStream, newEntry, fs)

                fs.Close()
            End Using

        End Sub

        ''' <summary>
        ''' Gets the relative path to a filename.
        ''' </summary>
        ''' <param name="filespec">the folder to base the relative path from</param>
        ''' <param name="folder">the folder to make the relative path to</param>
        ''' <returns>The path, including a leading "\", i.e. \readme.txt</returns>
        Private Function GetRelativePath(ByVal filespec As String, ByVal folder As String) As String

            If folder Is Nothing Then Return Nothing

            If filespec Is Nothing Then Return folder

            ' GetFiles returns paths that start with sourceFolder exactly as passed. For example,
            ' "C:\src" and "C:\src\a\b.txt" give "\a\b.txt", while "C:\src\" gives "a\b.txt".
            If folder.StartsWith(filespec) Then
                Return folder.Remove(0, filespec.Length)
            End If

            Return folder

        End Function

        ''' <summary>
        ''' Adds a single entry to the stream
        ''' </summary>
        ''' <param name="outStream">stream to add</param>
        ''' <param name="zipEntry">the entry</param>
        ''' <param name="dataStream">the actual data stream</param>
        Private Sub AddEntry(ByVal outStream As ZipOutputStream, ByVal zipEntry As ZipEntry,
                             ByVal dataStream As IO.Stream)

            outStream.PutNextEntry(zipEntry)

            ' The VB upper bound is 65534, so this buffer holds 65535 bytes.
            Dim barData As Byte() = New Byte(65534) {}

            digester.Reset()
            Dim bytesRead As Integer = dataStream.Read(barData, 0, barData.Length)

            Do While bytesRead > 0

                digester.Update(New ArraySegment(Of Byte)(barData, 0, bytesRead))
                outStream.Write(barData, 0, bytesRead)

                bytesRead = dataStream.Read(barData, 0, barData.Length)
            Loop

            ' The CRC covers exactly the bytes streamed into this entry.
            zipEntry.Crc = digester.Value

        End Sub

        ''' <summary>
        ''' Strips the leading \ when storing a file since the sharpziplib library was adding an extra "_"
        ''' </summary>
        Private Shared Function CleanFilename(ByVal filename As String) As String

            ' Only one leading separator is removed, a backslash first and then a slash.
            If filename.StartsWith("\") Then filename = filename.Remove(0, 1)

            If filename.StartsWith("/") Then filename = filename.Remove(0, 1)

            Return filename

        End Function

        ''' <summary>
        ''' Gets the fully qualified file names and paths
        ''' </summary>
        Private Shared Function GetFileArray(ByVal sourceFolder As String,
                                             ByVal fileMask As String, ByVal recurse As Boolean) As String()

            If recurse Then
                Return IO.Directory.GetFiles(sourceFolder, fileMask, IO.SearchOption.AllDirectories)
            End If

            Return IO.Directory.GetFiles(sourceFolder, fileMask, IO.SearchOption.TopDirectoryOnly)

        End Function

        ''' <summary>
        ''' Extracts all the files from a zip to a destination folder
        ''' </summary>
        ''' <param name="zipFilename">the zip to extract</param>
        ''' <param name="destFolder">the destination folder</param>
        ''' <param name="password">the password or null for none</param>
        ''' <param name="overwriteExisting">true to overwrite</param>
        Private Sub ExtractFilesFromZipImplementation(ByVal zipFilename As String, ByVal destFolder As String,
                                                      ByVal password As String, ByVal overwriteExisting As Boolean)

            If Not destFolder.EndsWith("\") Then destFolder &= "\"

            Dim inStream As ZipInputStream = New ZipInputStream(New IO.FileStream(zipFilename, IO.FileMode.Open))

            Try

                inStream.Password = password
                Dim entry As ZipEntry
                Dim barData As Byte() = New Byte(65535) {}

                entry = inStream.GetNextEntry()

                Do While Not entry Is Nothing

                    Dim entryPath As String = ResolveEntryPath(destFolder, entry.Name)

                    If entryPath Is Nothing Then
                        ' An entry that would land outside destFolder is skipped by reading its
                        ' data to the end before moving to the next entry.
                        Do While (inStream.Read(barData, 0, barData.Length)) > 0
                        Loop
                    ElseIf entry.IsDirectory Then
                        If Not IO.Directory.Exists(entryPath) Then
                            IO.Directory.CreateDirectory(entryPath)
                        End If

                        ' Directory entries carry no data, but the stream is drained before the
                        ' next entry.
                        Do While (inStream.Read(barData, 0, barData.Length)) > 0
                        Loop
                    Else
                        If Not IO.File.Exists(entryPath) OrElse overwriteExisting Then
                            ' Parent folders are created because an entry's folder may not appear
                            ' as a directory entry of its own.
                            Dim parentPath As String = IO.Path.GetDirectoryName(entryPath)

                            If Not IO.Directory.Exists(parentPath) Then
                                Dim createParentFolder As IO.DirectoryInfo = IO.Directory.CreateDirectory(parentPath)
                            End If

                            CopyStreamToFile(inStream, entryPath, entry.Size)
                        End If
                    End If

                    entry = inStream.GetNextEntry()
                Loop

            Finally
                inStream.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Resolves an entry name below the destination folder; Nothing if it would leave that folder
        ''' </summary>
        Private Shared Function ResolveEntryPath(ByVal destFolder As String, ByVal entryName As String) As String

            Dim basePath As String = IO.Path.GetFullPath(destFolder)
            ' The trailing "\" stops a sibling such as C:\out2\ from passing the prefix test
            ' against C:\out.
            If Not basePath.EndsWith("\") Then basePath &= "\"

            ' Leading separators are trimmed so Path.Combine does not treat the entry as rooted,
            ' and GetFullPath collapses "..". For example, "../x.txt" under C:\out\ resolves to
            ' C:\x.txt, fails the prefix test, and yields Nothing.
            Dim fullPath As String = IO.Path.GetFullPath(IO.Path.Combine(basePath, entryName.TrimStart("/"c, "\"c)))

            If Not fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then Return Nothing

            Return fullPath

        End Function

        ''' <summary>
        ''' Copies from inStream to the destFilename path
        ''' </summary>
        Private Shared Sub CopyStreamToFile(ByVal inStream As IO.Stream,
                                            ByVal destFilename As String,
                                            ByVal expectedSizeUncompressed As Long)

            ' When the stream cannot be read, no file is created.
            If Not inStream.CanRead Then Exit Sub

            Dim outStream As IO.FileStream = Nothing

            Try
                Dim barData As Byte() = New Byte(65535) {}
                outStream = New IO.FileStream(destFilename, IO.FileMode.Create)

                ' Keep writing to disk until hiting the end of the data
                If expectedSizeUncompressed <> 0 Then
                    Dim bytesRead As Integer = inStream.Read(barData, 0, barData.Length)

                    Do While bytesRead > 0
                        outStream.Write(barData, 0, bytesRead)
                        bytesRead = inStream.Read(barData, 0, barData.Length)
                    Loop
                End If

            Finally

                If Not outStream Is Nothing Then
                    outStream.Close()
                End If
            End Try

        End Sub

#End Region

    End Class

End Namespace
