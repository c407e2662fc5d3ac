Imports PostStream_Core_API

Public Class FilemanagerTests

    ''' <summary>
    ''' xUnit builds a new instance per fact, so each test gets its own Filemanager and a fresh
    ''' Prepare call.
    ''' </summary>
    Private ReadOnly fm As New Filemanager

    Public Sub New()
        Prepare()
    End Sub

    ''' <summary>
    ''' The file's own name is written as its content, so every touched file is non-empty. The full
    ''' path is returned.
    ''' </summary>
    Private Shared Function Touch(folder As String, name As String) As String
        Dim file = Path.Combine(folder, name)
        IO.File.WriteAllText(file, name)
        Return file
    End Function

    <Fact>
    Public Sub FileOperations_CountCopyMoveAndDelete()
        Dim src = NewFolder("fm_src"), dst = NewFolder("fm_dst")
        Dim jpg = Touch(src, "a.jpg"), pdf = Touch(src, "b.pdf")
        ' ImagePart1.jpg is counted by CountFiles, giving 2, but not by CountFilesMusterScan,
        ' giving 1.
        Touch(src, "ImagePart1.jpg")

        Assert.True(fm.ExistDirectory(src))
        Assert.True(fm.ExistFile(jpg))
        Assert.Equal(2, fm.CountFiles(src, "*.jpg"))
        Assert.Equal(1, fm.CountFilesMusterScan(src, "*.jpg"))
        Dim listed = fm.GetFiles(src, "*.pdf")
        Assert.Equal("b.pdf", listed.Single().Filename)
        ' GetFiles numbers its entries starting at 1, so the single PDF has Index 1.
        Assert.Equal(1, listed.Single().Index)

        Assert.True(fm.CopyOriginal(jpg, Path.Combine(dst, "a.jpg")))
        ' The target already exists from the previous copy, so CopyFile_IfNotExist returns False.
        Assert.False(fm.CopyFile_IfNotExist(jpg, Path.Combine(dst, "a.jpg")))
        Assert.True(fm.CopyForJoin(pdf, Path.Combine(dst, "c.pdf")))
        Assert.True(fm.DeleteFile(Path.Combine(dst, "c.pdf")))
        ' Deleting a file that is already gone: DeleteFile reports False while DeleteFile2 reports
        ' True.
        Assert.False(fm.DeleteFile(Path.Combine(dst, "c.pdf")))
        Assert.True(fm.DeleteFile2(Path.Combine(dst, "c.pdf")))

        ' dst already holds a.jpg, and afterwards a.jpg is still in src, so a file whose name
        ' exists at the target stays behind while MoveFiles still returns True.
        Assert.True(fm.MoveFiles(src, dst))
        Assert.Equal({"a.jpg"}, Directory.GetFiles(src).Select(AddressOf Path.GetFileName))
        ' Ordinal ordering puts the upper-case "ImagePart1.jpg" before the lower-case names,
        ' independent of culture.
        Assert.Equal({"ImagePart1.jpg", "a.jpg", "b.pdf"}, Directory.GetFiles(dst).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal))

        ' DeleteSpezFiles with "Image" removes ImagePart1.jpg, and DeleteErrorFiles with ".jpg"
        ' removes b.pdf, leaving only a.jpg.
        Assert.True(fm.DeleteSpezFiles(dst, "Image"))
        Assert.True(fm.DeleteErrorFiles(dst, ".jpg"))
        Assert.Equal({"a.jpg"}, Directory.GetFiles(dst).Select(AddressOf Path.GetFileName))
        Touch(dst, "Thumbs.db")
        ' DeleteAllFiles removes everything except Thumbs.db.
        Assert.True(fm.DeleteAllFiles(dst))
        Assert.Equal({"Thumbs.db"}, Directory.GetFiles(dst).Select(AddressOf Path.GetFileName))
    End Sub

    <Fact>
    Public Sub ErrorFiles_GoToTheErrorFilesFolder()
        ' The error folder is created under Root as Stapelverarbeitung/ErrorFiles, which is where
        ' MoveErrorFiles puts its files.
        Dim errorDir = NewFolder("Stapelverarbeitung/ErrorFiles")
        Dim src = NewFolder("fm_err")
        Touch(src, "good.jpg")
        Touch(src, "bad.tif")
        Touch(src, "Thumbs.db")
        Dim before = anzahlFehler

        Assert.True(fm.MoveErrorFiles(src, ".jpg"))
        ' Files with the wrong extension are moved out, while Thumbs.db and the .jpg stay. The
        ' moved name gets a marker, a dd.MM.yyyy HH-mm-ss stamp and the original name.
        Assert.Equal({"Thumbs.db", "good.jpg"}, Directory.GetFiles(src).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal))
        Assert.Matches("^--- FehlerhaftesKopiererDateiFormat ---\d\d\.\d\d\.\d{4} \d\d-\d\d-\d\d---bad\.tif$", Path.GetFileName(Directory.GetFiles(errorDir).Single()))

        ' The name is passed with a leading backslash. The file is copied with a "--- keinA4Format
        ' ---" prefix, and the source stays in place.
        Assert.True(fm.MoveErrorFormat(src, "\good.jpg"))
        Assert.True(File.Exists(Path.Combine(errorDir, "--- keinA4Format ---good.jpg")))
        Assert.True(File.Exists(Path.Combine(src, "good.jpg")))
        ' Each of the two error operations raises the shared counter anzahlFehler by one.
        Assert.Equal(before + 2, anzahlFehler)
    End Sub

    <Fact>
    Public Sub FileOperations_ReportFailures()
        Dim dir = NewFolder("fm_fail")
        Dim file = Touch(dir, "a.jpg")
        Dim missing = Path.Combine(Root, "no such folder")

        ' Copying a file onto itself and listing a missing folder each show one window.
        ' DialogAnswer closes them, and its Count of 2 confirms exactly two were shown.
        Using answer As New DialogAnswer
            Assert.False(fm.CopyOriginal(file, file))
            Assert.Empty(fm.GetFiles(missing, "*"))
            Assert.Equal(2, answer.Count)
        End Using
        Assert.Equal(0, fm.CountFiles(missing, "*"))
        ' An empty source folder gives False, but a missing source lets DirectoryNotFoundException
        ' through.
        Assert.False(fm.MoveFiles(NewFolder("fm_empty"), dir))
        Assert.Throws(Of DirectoryNotFoundException)(Function() fm.MoveFiles(missing, dir))
    End Sub

    <Fact>
    Public Sub FreeNames_AreNumberedOrVersioned()
        Dim dir = NewFolder("fm_names")
        Touch(dir, "Scan.pdf")
        Touch(dir, "Scan_1.pdf")
        Touch(dir, "Brief.pdf")
        Touch(dir, "Brief_(v1).pdf")
        Touch(dir, "Akte_(v3).pdf")

        ' Scan.pdf and Scan_1.pdf are taken, so the next free name is Scan_2. A free name comes
        ' back unchanged.
        Assert.Equal("Scan_2", fm.RekursivRedundant("Scan", dir, ".pdf"))
        Assert.Equal("Frei", fm.RekursivRedundant("Frei", dir, ".pdf"))
        ' This overload takes name, extension and folder in a different order, and trims the
        ' spaces around the name.
        Assert.Equal("Scan_2", fm.HandleRedundantConverterFiles(" Scan ", ".pdf", dir))
        ' Brief_(v1) exists, so the next version is (v2). An existing Akte_(v3) yields the minor
        ' version (v3.1).
        Assert.Equal("Brief_(v2)", fm.RekursivRedundantVersion("Brief", dir, ".pdf"))
        Assert.Equal("Akte_(v3.1)", fm.HandleRedundantConverterFilesVersion2("Akte_(v3)", ".pdf", dir))
        Assert.Equal("", fm.RekursivRedundant("", dir, ".pdf"))
    End Sub

    <Fact>
    Public Sub FileVersion_ReadsTheVersionFromTheName()
        ' The version is the text inside the "_(v…)" suffix. A name without that suffix reports
        ' "original".
        Assert.Equal("2", fm.GetFileVersion("Brief_(v2).pdf"))
        Assert.Equal("3.1", fm.GetFileVersion("Brief_(v3.1).pdf"))
        Assert.Equal("original", fm.GetFileVersion("Brief.pdf"))
    End Sub

    <Fact>
    Public Sub PathLength_Limits()
        ' A 235-character path is accepted and a 236-character path is not.
        Assert.True(fm.GetPathLengthOK(New String("a"c, 235)))
        Assert.False(fm.GetPathLengthOK(New String("a"c, 236)))

        ' The folder is 200 characters long: the slash plus 199.
        Dim folder = "/" & New String("p"c, 199)
        Assert.Equal("kurz.pdf", fm.PfadLaenge(folder, " kurz.pdf "))
        Using answer As New DialogAnswer
            ' The 60-character name is cut to 50 characters plus ".pdf", so 200 + 1 separator + 54
            ' = 255 characters in total. One window is shown and answered.
            Dim name = fm.PfadLaenge(folder, New String("n"c, 60) & ".pdf")
            Assert.Equal(New String("n"c, 50) & ".pdf", name)
            Assert.Equal(255, Path.Combine(folder, name).Length)
            Assert.Equal(1, answer.Count)
        End Using
    End Sub

    <Fact>
    Public Sub FileState_InUseReadOnlyAndDates()
        Dim file = Touch(NewFolder("fm_state"), "a.pdf")

        Assert.False(fm.IsFileInUse(file))
        Assert.False(fm.IsFileInUse_ReadMod(file))
        ' Holding the file open with FileShare.None makes both in-use checks report True. A
        ' missing file reports not in use.
        Using New FileStream(file, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Assert.True(fm.IsFileInUse(file))
            Assert.True(fm.IsFileInUse_ReadMod(file))
        End Using
        Assert.False(fm.IsFileInUse(Path.Combine(Root, "missing.pdf")))

        fm.SetFileReadAccess(file, True)
        Assert.True(New FileInfo(file).IsReadOnly)
        fm.SetFileReadAccess(file, False)
        Assert.False(New FileInfo(file).IsReadOnly)

        Dim changed = New Date(2024, 5, 17, 8, 30, 0)
        IO.File.SetLastWriteTime(file, changed)
        ' The expected value uses Date.ToString, so the comparison follows the current culture's
        ' format.
        Assert.Equal(changed.ToString, fm.GetFileChangeDateInfo(file))
        Assert.Equal(IO.File.GetCreationTime(file).ToString, fm.GetFileDateInfo(file))
    End Sub

    <Fact>
    Public Sub Images_PartAndLoad()
        Dim source As New Bitmap(10, 10)
        source.SetPixel(5, 5, Color.Red)

        ' Cropping at (5,5) moves the red pixel to (0,0) of the part.
        Dim part = fm.GetPicturePart(source, New Rectangle(5, 5, 2, 3))
        Assert.Equal(New Size(2, 3), part.Size)
        Assert.Equal(Color.Red.ToArgb, part.GetPixel(0, 0).ToArgb)
        ' A zero-width rectangle still yields a 1×1 bitmap.
        Assert.Equal(New Size(1, 1), fm.GetPicturePart(source, New Rectangle(0, 0, 0, 5)).Size)

        Dim dir = NewFolder("fm_img")
        Dim png = Path.Combine(dir, "a.png")
        source.Save(png, Imaging.ImageFormat.Png)
        Dim loaded = fm.LoadBitmap(png)
        Assert.Equal(New Size(10, 10), loaded.Size)
        Assert.Equal(Color.Red.ToArgb, loaded.GetPixel(5, 5).ToArgb)
        Dim empty = Path.Combine(dir, "empty.png")
        IO.File.WriteAllBytes(empty, {})
        ' An empty file makes LoadBitmap return Nothing instead of throwing.
        Assert.Null(fm.LoadBitmap(empty))
    End Sub

End Class
