' Wraps System.IO and Visual Basic file calls for a document pipeline: checking, counting,
' listing, copying, deleting and moving files, probing locks, shortening over-long paths and
' loading images without keeping their files open. Most methods catch every exception and turn it
' into False, 0, Nothing or the unchanged input, some after a message box, so callers see failure
' only in the return value. The two Rekursiv methods find a free file name by recursing with a
' growing suffix. They share the indx and anz fields as their counter state, so one instance must
' not run two such searches at once.
Imports Microsoft.Win32
Imports System.IO

Public Class Filemanager


    Dim konstanten As New ProjektKonstanten
    Public outFiles As New List(Of String)
    ''' <summary>
    ''' Next suffix number the Rekursiv name searches will try; every search leaves it back at 1.
    ''' </summary>
    Dim indx As Integer = 1
    ''' <summary>
    ''' Digit count of the suffix number last appended, so the next recursion step knows how many
    ''' characters to cut before adding the next one.
    ''' </summary>
    Dim anz As Integer = 1
    Public Const reserveZeichen As Integer = 21


    Public Function ExistDirectory(path As String) As Boolean
        Try
            Return System.IO.Directory.Exists(path)
        Catch ex As Exception
            MsgBox("Exception in filemanager-ExistDirectory: " + ex.Message)
            Return False
        End Try
    End Function

    Public Function ExistFile(path As String) As Boolean
        Try
            Return System.IO.File.Exists(path)
        Catch ex As Exception
            MsgBox("Exception in filemanager-ExistFile: " + ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' searchString is a wildcard pattern such as "*.jpg"; a missing directory and any exception
    ''' both give 0, so 0 cannot tell an empty folder from a failure.
    ''' </summary>
    Public Function CountFiles(sourceDirectory As String, searchString As String) As Integer
        Try
            Dim info As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(sourceDirectory)
            If (info.Exists) Then
                Return info.GetFiles(searchString).Length
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Counts like CountFiles but skips any file whose name contains "ImagePart", the stem of the
    ''' OCR part image names in ProjektKonstanten; the test is case-sensitive.
    ''' </summary>
    Public Function CountFilesMusterScan(sourceDirectory As String, searchString As String) As Integer
        Try

            Dim counter As Integer = 0
            Dim info As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(sourceDirectory)
            If (info.Exists) Then
                For Each f As System.IO.FileInfo In info.GetFiles(searchString)
                    If Not f.Name.Contains("ImagePart") Then
                        counter += 1
                    End If
                Next
                Return counter
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Rows get a 1-based Index in the order the file system returns the files; on any exception,
    ''' such as a missing directory, the message is shown and the rows gathered so far, possibly
    ''' none, are returned.
    ''' </summary>
    Public Function GetFiles(sourceDirectory As String, searchString As String) As List(Of Global.PostStream_Core_API.Models.EMailAtachDGV)
        GetFiles = New List(Of Global.PostStream_Core_API.Models.EMailAtachDGV)
        Dim index As Integer = 1
        Try
            Dim info As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(sourceDirectory)

            Dim fileList As List(Of IO.FileInfo) = info.GetFiles(searchString).ToList()
            For Each f As System.IO.FileInfo In fileList
                GetFiles.Add(New Global.PostStream_Core_API.Models.EMailAtachDGV With {.Index = index, .Filename = f.Name})
                index += 1
            Next

        Catch ex As Exception
            MsgBox("Exception in filemanager-GetFiles: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' File.Copy is called without overwrite, so an existing destination throws and ends in the
    ''' message and False.
    ''' </summary>
    Public Function CopyOriginal(source As String, destination As String) As Boolean
        Try
            System.IO.File.Copy(source, destination)
            Return True
        Catch ex As Exception
            MsgBox("Exception in filemanager-CopyOriginal: " + ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' False means either that the destination already existed, with no message, or that the copy
    ''' failed, after a message; only True proves a new file was written.
    ''' </summary>
    Public Function CopyFile_IfNotExist(source As String, destination As String) As Boolean
        Try
            If Not FileIO.FileSystem.FileExists(destination) Then
                System.IO.File.Copy(source, destination)
                CopyFile_IfNotExist = True
            Else

                CopyFile_IfNotExist = False
            End If
        Catch ex As Exception
            MsgBox("Exception in filemanager-CopyFile_IfNotExist: " + ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same copy as CopyOriginal but without a message, so a refused or failed copy shows only as
    ''' False.
    ''' </summary>
    Public Function CopyForJoin(source As String, destination As String) As Boolean
        Try
            System.IO.File.Copy(source, destination)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True only when a file was actually removed; an absent file gives False without a delete
    ''' attempt.
    ''' </summary>
    Public Function DeleteFile(destination As String) As Boolean
        Try
            If System.IO.File.Exists(destination) Then
                System.IO.File.Delete(destination)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' File.Delete does not throw for a file that is not there, so this returns True for absent
    ''' files too, unlike DeleteFile.
    ''' </summary>
    Public Function DeleteFile2(destination As String) As Boolean
        Try
            System.IO.File.Delete(destination)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes top-level files only and leaves subfolders alone; the first failure stops the loop,
    ''' keeps the remaining files and returns False.
    ''' </summary>
    Public Function DeleteAllFiles(destination As String) As Boolean
        Try
            Dim target As String() = System.IO.Directory.GetFiles(destination)
            For i As Integer = 0 To target.Length - 1

                Dim fi As System.IO.FileInfo = New System.IO.FileInfo(target(i))
                ' File.Delete throws on read-only files, so the attribute is cleared first; .db
                ' files lose the flag too even though they are kept.
                fi.IsReadOnly = False

                If IO.Path.GetExtension(target(i)).ToLower <> ".db" Then
                    System.IO.File.Delete(target(i))
                End If

            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function DeleteSpezFiles(destination As String, aktuellStackName As String) As Boolean
        Try
            ' The pattern is a name prefix: "Stack1" matches "Stack1.pdf" and also "Stack10.jpg".
            Dim target As String() = System.IO.Directory.GetFiles(destination, aktuellStackName + "*")
            For i As Integer = 0 To target.Length - 1
                System.IO.File.Delete(target(i))
            Next
            Return True
        Catch ex As Exception
            MsgBox("Exception in filemanager-DeleteSpezFiles: " + ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Keeps a file only when the last four characters of its full path equal rightString exactly,
    ''' so rightString must be four characters such as ".jpg"; the test is case-sensitive, so
    ''' "a.JPG" is deleted while ".jpg" files stay.
    ''' </summary>
    Public Function DeleteErrorFiles(destination As String, rightString As String) As Boolean
        Try
            Dim target As String() = System.IO.Directory.GetFiles(destination)
            For i As Integer = 0 To target.Length - 1
                If target(i).Substring(target(i).Length - 4) <> rightString Then
                    System.IO.File.Delete(target(i))
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function MoveFiles(source As String, dest As String) As Boolean
        ' Listed outside the Try, so a missing source directory throws to the caller instead of
        ' returning False.
        Dim target As String() = System.IO.Directory.GetFiles(source)
        Try
            MoveFiles = False
            For i As Integer = 0 To target.Length - 1
                ' An existing file of that name in dest is kept, and so is the source file.
                If Not System.IO.File.Exists(dest + "\" + Path.GetFileName(target(i))) Then
                    ' Copy then delete rather than File.Move; if the delete fails, the file exists
                    ' in both places and the method returns False.
                    System.IO.File.Copy(target(i), dest + "\" + Path.GetFileName(target(i)))
                    System.IO.File.Delete(target(i))
                End If
                ' Set for every file looked at, skipped or not, so False here only means that
                ' source held no files.
                MoveFiles = True
            Next
        Catch ex As Exception
            MsgBox("Exception in filemanager-MoveFiles: " + ex.Message)
            Return False
        End Try
    End Function

    Public Function MoveErrorFiles(source As String, rightString As String) As Boolean
        Dim target As String() = System.IO.Directory.GetFiles(source)
        Try
            MoveErrorFiles = False
            Dim neu As String
            For i As Integer = 0 To target.Length - 1

                'Thumbs.db kann nicht gemoved werden!
                If target(i).Substring(target(i).Length - 4) <> rightString And Path.GetFileName(target(i)).ToLower <> "thumbs.db" Then
                    ' Target is the error directory, a marker, the current time and the original
                    ' name; the time uses hyphens because colons are not allowed in Windows file
                    ' names, and a same-named file moved there in the same second makes the copy
                    ' throw.
                    neu = GetErrorFilesDirectory() + "\--- FehlerhaftesKopiererDateiFormat ---" & Now.ToString("dd.MM.yyyy HH-mm-ss") & "---" + Path.GetFileName(target(i))
                    ' Counted before the copy, so a copy that then fails is still counted.
                    anzahlFehler += 1
                    System.IO.File.Copy(target(i), neu)
                    System.IO.File.Delete(target(i))
                    ' Stays False unless at least one file was moved.
                    MoveErrorFiles = True
                End If

            Next
        Catch ex As Exception
            MsgBox("Exception in filemanager-MoveErrorFiles: " + ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies only; the source file stays in place. TextBoxFile is appended to TextBoxSource with
    ''' no separator, so it carries its own first character, which Substring(1) drops for the
    ''' target: file "\a.jpg" gives "--- keinA4Format ---a.jpg".
    ''' </summary>
    Public Function MoveErrorFormat(TextBoxSource As String, TextBoxFile As String) As Boolean
        Try
            Dim target As String = GetErrorFilesDirectory() + "\--- keinA4Format ---" + TextBoxFile.Substring(1)
            anzahlFehler += 1
            System.IO.File.Copy(TextBoxSource + TextBoxFile, target)
            Return True
        Catch ex As Exception
            MsgBox("Exception in filemanager-MoveErrorFormat: " + ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Draws Region of SourceImage, in pixels, onto a new bitmap of the region's size, so the
    ''' result owns its pixels and the caller must dispose it. An empty or negative region still
    ''' yields a 1x1 bitmap; only an exception returns Nothing.
    ''' </summary>
    Public Function GetPicturePart(SourceImage As Image, Region As Rectangle) As Bitmap
        Try
            If Region.Width > 0 And Region.Height > 0 Then
                Dim bmpSource As Bitmap
                bmpSource = New Bitmap(Region.Width, Region.Height)
                Using g As Graphics = Graphics.FromImage(bmpSource)
                    g.DrawImage(SourceImage, New Rectangle(0, 0, Region.Width, Region.Height), Region, GraphicsUnit.Pixel)
                End Using
                GetPicturePart = bmpSource
            Else
                Dim bmpSource As Bitmap
                bmpSource = New Bitmap(1, 1)
                Using g As Graphics = Graphics.FromImage(bmpSource)
                    g.DrawImage(SourceImage, New Rectangle(0, 0, 1, 1), Region, GraphicsUnit.Pixel)
                End Using
                GetPicturePart = bmpSource
            End If
        Catch ex As Exception
            MsgBox("Exception in filemanager-GetPicturePart: " & ex.Message)
            GetPicturePart = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns correctString, without format, changed until destination holds no such file. With
    ''' "report" taken, step one appends "_1"; if that is taken too, the last 1+anz characters
    ''' ("_1") are cut and "_2" added, so "report_9" becomes "report_10" and then, cutting three
    ''' characters, "report_11". Nothing or an empty name or format returns the input unchanged, and
    ''' each taken name costs one recursion level.
    ''' </summary>
    Public Function RekursivRedundant(correctString As String, destination As String, format As String) As String

        If correctString <> Nothing And format <> Nothing Then
            If correctString <> "" And format <> "" Then
                If ExistFile(destination + "\" + correctString + format) Then
                    If indx > 1 Then
                        correctString = correctString.Substring(0, correctString.Length - (1 + anz)) + "_" & indx
                    Else
                        correctString = correctString + "_" & indx
                    End If
                    anz = indx.ToString().Length
                    indx += 1
                    correctString = RekursivRedundant(correctString, destination, format)
                End If
                ' Runs on the way back out of every level, so the counters are back to 1 before
                ' the next top-level call.
                indx = 1
                anz = 1
            End If
        End If

        Return correctString


    End Function

    ''' <summary>
    ''' Like RekursivRedundant but with version suffixes. A plain name gains "_(v1)", then "_(v2)"
    ''' and so on. A name already holding "_(v" gets a sub-version instead: taken "report_(v3)"
    ''' becomes "report_(v3.1)", then "report_(v3.2)".
    ''' </summary>
    Public Function RekursivRedundantVersion(correctString As String, destination As String, format As String) As String

        If correctString <> Nothing And format <> Nothing Then

            If correctString <> "" And format <> "" Then

                Dim zeile As String = Path.Combine(destination, correctString) + format
                If ExistFile(zeile) Then
                    'Neu: ist es eine originale Datei? Wenn versioniert -> neuer versionsindex, wenn original datei _(v0)
                    If zeile.Contains("_(v") Then
                        If indx > 1 Then
                            ' Cuts anz digits plus the closing parenthesis, e.g. "1)" from
                            ' "report_(v1)", and writes the next number and ")".
                            correctString = correctString.Substring(0, correctString.Length - 1 - anz) & indx & ")"
                        Else
                            correctString = correctString.Substring(0, correctString.Length - 1) + "." & indx & ")"

                        End If
                        anz = indx.ToString().Length
                        indx += 1
                        correctString = RekursivRedundantVersion(correctString, destination, format)

                    Else

                        If indx > 1 Then
                            ' Removes a whole "_(vN)" suffix, 4 characters plus anz digits long,
                            ' before writing the next one.
                            correctString = correctString.Substring(0, correctString.Length - (4 + anz)) + "_(v" & indx & ")"
                        Else
                            correctString = correctString + "_(v" & indx & ")"
                        End If
                        anz = indx.ToString().Length
                        indx += 1
                        correctString = RekursivRedundantVersion(correctString, destination, format)
                    End If

                End If
                indx = 1
                anz = 1
            End If
        End If

        Return correctString


    End Function

    Public Function HandleRedundantConverterFiles(correctString As String, format As String, ByVal destination As String) As String

        Try

            ' The name is trimmed before the search, so the returned name may differ from the
            ' input even when nothing collides.
            correctString = Trim(correctString)
            correctString = RekursivRedundant(correctString, destination, format)

            Return correctString
        Catch ex As Exception
            MsgBox("Exception in filemanager-HandleRedundantConverterFiles: " + ex.Message)
            Return correctString
        End Try
    End Function

    Public Function HandleRedundantConverterFilesVersion2(correctString As String, format As String, ByVal destination As String) As String

        Try

            correctString = Trim(correctString)
            correctString = RekursivRedundantVersion(correctString, destination, format)

            Return correctString
        Catch ex As Exception
            MsgBox("Exception in filemanager-HandleRedundantConverterFilesVersion2: " + ex.Message)
            Return correctString
        End Try
    End Function

    Function GetPathLengthOK(pfad As String) As Boolean

        If pfad.Length <= 235 Then 'Neu: 260 -> 255 -> 235 Puffer
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shortens only the name stem when pfad joined with name exceeds 255 characters: a
    ''' 200-character folder and a 70-character stem with ".pdf" give 275, and the stem is cut to
    ''' 254-(200+4)=50 characters, total 255. If pfad and extension alone reach 254, Substring gets
    ''' a negative length, the message shows, and the trimmed but uncut name comes back.
    ''' </summary>
    Function PfadLaenge(pfad As String, name As String) As String

        'pfadname|name|format
        Try
            Dim NameOnly As String
            Dim Extension As String
            Dim NameNeu As String
            name = Trim(name)

            If Path.Combine(pfad, name).Length > 255 Then
                NameOnly = IO.Path.GetFileNameWithoutExtension(name)
                Extension = IO.Path.GetExtension(name)

                NameNeu = NameOnly.Substring(0, 254 - (pfad.Length + Extension.Length))
                MsgBox("Die Pfadlänge wurde überschritten (max.255). Der Dateiname wurde entsprechend gekürzt!")
                name = NameNeu + Extension
            End If
            PfadLaenge = name
        Catch ex As Exception
            MsgBox("Exception in filemanager-FilenameLaenge: " + ex.Message)
            PfadLaenge = name
        End Try

    End Function


    ''' <summary>
    ''' Opens the file through a Visual Basic file number with read-write access and no sharing;
    ''' success means no other handle conflicted, and Finally releases the number. Any open failure,
    ''' including missing permission, counts as in use; a missing file counts as free.
    ''' </summary>
    Public Function IsFileInUse(fullFilePath As String) As Boolean

        Dim numberFile = FreeFile()
        If IO.File.Exists(fullFilePath) Then
            Try
                FileSystem.FileOpen(numberFile, fullFilePath, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                Return False
            Catch
                Return True
            Finally
                FileSystem.FileClose(numberFile)
            End Try
        End If

        Return False
    End Function


    ''' <summary>
    ''' Same probe with read access that denies others reading, so it only reports handles that
    ''' conflict with this lighter lock.
    ''' </summary>
    Public Function IsFileInUse_ReadMod(fullFilePath As String) As Boolean

        Dim numberFile = FreeFile()
        If IO.File.Exists(fullFilePath) Then
            Try
                FileSystem.FileOpen(numberFile, fullFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.LockRead)
                Return False
            Catch
                Return True
            Finally
                FileSystem.FileClose(numberFile)
            End Try
        End If

        Return False
    End Function

    ''' <summary>
    ''' Reads the version from a name made by RekursivRedundantVersion: extension and closing
    ''' parenthesis are cut, then the text after the last "v" is returned, so "report_(v3.1).pdf"
    ''' gives "3.1". Names without "_(v" give "original"; an empty stem throws, as nothing here
    ''' catches.
    ''' </summary>
    Public Function GetFileVersion(txt As String) As String
        txt = IO.Path.GetFileNameWithoutExtension(txt)
        txt = txt.Substring(0, txt.Length - 1)
        If txt.Contains("_(v") Then
            txt = txt.Substring(txt.LastIndexOf("v") + 1)
        Else
            txt = "original"
        End If
        Return txt
    End Function


    ''' <summary>
    ''' Reads the whole file into memory and closes it before building the bitmap, so the file stays
    ''' unlocked while the image is in use. The MemoryStream is left open because a Bitmap needs its
    ''' stream for its lifetime. An empty file gives Nothing; read errors show a message and give
    ''' Nothing.
    ''' </summary>
    Function LoadBitmap(ByRef pfad As String) As Bitmap
        'Achtung: Funktion nur hier möglich, weil mittlerweile der FileSteam mit using-Abschluss auf den File zugreift!
        Try
            Dim fs As Byte()
            Using br As New BinaryReader(File.OpenRead(pfad))
                fs = br.ReadBytes(Convert.ToInt32(br.BaseStream.Length))
            End Using

            If fs.Length > 0 Then
                Dim ms As MemoryStream
                ms = New MemoryStream(fs)
                fs = Nothing
                LoadBitmap = New Bitmap(ms)
            Else
                fs = Nothing
                LoadBitmap = Nothing
            End If
        Catch ex As Exception
            MsgBox("Exception in Leerseite-LoadBitmap: " + ex.Message + " , " + pfad)
            Return Nothing
        End Try
    End Function


    Sub SetFileReadAccess(ByVal FileName As String, ByVal SetReadOnly As Boolean)
        Dim fInfo As New FileInfo(FileName)

        fInfo.IsReadOnly = SetReadOnly
    End Sub

    Function GetFileDateInfo(ByVal FileName As String) As String
        Dim msg As String
        Dim fInfo As New FileInfo(FileName)
        msg = fInfo.CreationTime.ToString
        Return msg
    End Function

    Function GetFileChangeDateInfo(ByVal FileName As String) As String
        Dim msg As String
        Dim fInfo As New FileInfo(FileName)
        msg = fInfo.LastWriteTime.ToString
        Return msg
    End Function

End Class
