''' <summary>
''' Exercises the shared pelritoUtils helpers end to end against a sandbox folder: settings and
''' config files, quoted-field record strings, CSV parsing and conversions, file and folder
''' operations, job paths and status, date formats, PINs, job file encryption, and screen and text
''' helpers. Every test works under Root, which comes from the Sandbox base class, so file paths,
''' config writes and folder lookups all resolve inside it. Some tests depend on their own earlier
''' steps, such as writing config before reading derived paths, or creating a file before copying
''' it.
''' </summary>
Public Class UtilsTests
    Inherits Sandbox

    <Fact>
    Public Sub SettingsFilesKeepEachSetting()
        Dim sFile As String = Root & "\settings.txt"
        pelritoUtils.SetSetting("COLOUR", "Red", sFile)
        pelritoUtils.SetSetting("SIZE", "10", sFile)
        ' Writing COLOUR a second time must replace the old value, so the read below expects Blue.
        ' SHAPE was never written, so it reads back as an empty string.
        pelritoUtils.SetSetting("COLOUR", "Blue", sFile)
        Assert.Equal({"Blue", "10", ""}, {pelritoUtils.GetSetting("COLOUR", sFile), pelritoUtils.GetSetting("SIZE", sFile), pelritoUtils.GetSetting("SHAPE", sFile)})

        pelritoUtils.SetConfigSetting("STORAGE", "Internal")
        Assert.Equal("Internal", pelritoUtils.GetConfigSetting("STORAGE"))
        ' Config settings go to K-Config.txt under Root in the same NAME:"value", record form that
        ' the record helpers parse.
        Assert.Contains("STORAGE:""Internal"",", IO.File.ReadAllText(Root & "/K-Config.txt"))

        Dim frm As New Form With {.Name = "frmMap", .Left = 40, .Top = 30}
        pelritoUtils.SaveWindowLocation(frm, sFile)
        Dim frmAgain As New Form With {.Name = "frmMap"}
        Assert.True(pelritoUtils.RestoreWindowLocation(frmAgain, sFile))
        Assert.Equal({40, 30}, {frmAgain.Left, frmAgain.Top})
        ' Window positions are saved under the form's Name, so a form with no saved entry makes
        ' RestoreWindowLocation return False and leaves the form unchanged.
        Assert.False(pelritoUtils.RestoreWindowLocation(New Form With {.Name = "frmOther"}, sFile))
    End Sub

    <Fact>
    Public Sub RecordFieldsAreReadAndChanged()
        Dim sRecord As String = "CLASS:""Trees"",HEIGHT:""12"",PHOTO:""IMG1.JPG"""
        ' Field lookup ignores case, so "height" finds HEIGHT. A missing field gives an empty
        ' string.
        Assert.Equal({"Trees", "12", "12", ""}, {pelritoUtils.ExtractJSONfield("CLASS", sRecord), pelritoUtils.ExtractJSONfield("HEIGHT", sRecord), pelritoUtils.ExtractJSONfield("height", sRecord), pelritoUtils.ExtractJSONfield("GIRTH", sRecord)})
        Assert.Equal("{CLASS:""Trees"",HEIGHT:""14"",PHOTO:""IMG1.JPG""}", pelritoUtils.ReplaceJSONfield("HEIGHT", "14", "{" & sRecord & "}"))
        ' When the field is absent, ReplaceJSONfield appends it just before the closing brace.
        Assert.Equal("{CLASS:""Trees"",HEIGHT:""12"",PHOTO:""IMG1.JPG"",GIRTH:""3""}", pelritoUtils.ReplaceJSONfield("GIRTH", "3", "{" & sRecord & "}"))
        Assert.Equal("CLASS:""Trees"",PHOTO:""IMG1.JPG""", pelritoUtils.RemoveJSONfield("HEIGHT", sRecord))
        Assert.Equal("CLASS:""Trees"",PHOTO:""IMG1.JPG"",HEIGHT:""14""", pelritoUtils.UpdateJSONField("HEIGHT", "14", sRecord))
        Assert.Equal("HEIGHT:""12"",PHOTO:""IMG1.JPG"",CLASS:""Pipes""", pelritoUtils.UpdateJSONField("CLASS", "Pipes", sRecord))
        Assert.Equal({"CLASS", "HEIGHT", "PHOTO"}, pelritoUtils.ExtractJSONFieldNames("{" & sRecord & "}"))
        ' Returns only the fields that follow the named one, without a leading comma.
        Assert.Equal("PHOTO:""IMG1.JPG""", pelritoUtils.ExtractJSONRemainingfields("HEIGHT", sRecord))
        ' Both image values come back in record order, one from PHOTO and one from SKETCH.
        Assert.Equal({"IMG1.JPG", "IMG2.JPG"}, pelritoUtils.ExtractJSONListOfPhotos(sRecord & ",SKETCH:""IMG2.JPG"""))
    End Sub

    <Fact>
    Public Sub CsvFieldsAndConversions()
        ' Indexes start at zero. Index 5 is past the last of the three fields, so it gives an
        ' empty string.
        Assert.Equal({"a", "c", ""}, {pelritoUtils.getCSVField(0, "a,b,c"), pelritoUtils.getCSVField(2, "a,b,c"), pelritoUtils.getCSVField(5, "a,b,c")})
        Assert.Equal(2.5, pelritoUtils.getCSVFieldN(1, "1;2.5", ";"))
        ' A field that is not numeric, such as "x", converts to 0 rather than raising an error.
        Assert.Equal({7, 0}, {pelritoUtils.getCSVFieldI(0, "7,x"), pelritoUtils.getCSVFieldI(1, "7,x")})
        ' From index 1 of "a,b,c" the rest is "b,c". Index 4 is beyond the end, so the result is
        ' empty.
        Assert.Equal({"b,c", ""}, {pelritoUtils.getCSVRemainingFields(1, "a,b,c"), pelritoUtils.getCSVRemainingFields(4, "a,b,c")})
        ' Leading and trailing separators are counted too, so ",X,Y," gives 3.
        Assert.Equal({2, 3}, {pelritoUtils.getCharCount("X,Y,Z", ","), pelritoUtils.getCharCount(",X,Y,", ",")})
        Assert.Equal({12, 0, 0}, {pelritoUtils.ToInt("12"), pelritoUtils.ToInt("twelve"), pelritoUtils.ToInt("")})
        Assert.Equal({9000000000L, 0L}, {pelritoUtils.ToLong("9000000000"), pelritoUtils.ToLong("x")})
        Assert.Equal({2.5, 0}, {pelritoUtils.ToDouble("2.5"), pelritoUtils.ToDouble("x")})
        ' "2020-03-04" parses as 4 March (VB literal #3/4/2020#). Unparseable text falls back to 1
        ' January 2014.
        Assert.Equal({#3/4/2020#, #1/1/2014#}, {pelritoUtils.ToDate("2020-03-04"), pelritoUtils.ToDate("soon")})
    End Sub

    <Fact>
    Public Sub FilesAreWrittenCopiedMovedAndDeleted()
        Dim sFile As String = Root & "\a.txt"
        pelritoUtils.WriteCompleteFile(sFile, "one" & Environment.NewLine)
        ' AppendToFile writes the text followed by a newline, which is why the full read below
        ' ends in a newline after "two".
        Assert.True(pelritoUtils.AppendToFile(sFile, "two"))
        Assert.Equal("one" & Environment.NewLine & "two" & Environment.NewLine, pelritoUtils.ReadCompleteFile(sFile))
        Assert.Equal({"one", "two"}, pelritoUtils.ReadAllLines(sFile))
        Assert.Equal("", pelritoUtils.ReadCompleteFile(Root & "\none.txt"))
        ' The file checksum is the sum of the file's ASCII byte values, returned as a Long.
        Assert.Equal(CLng(Text.Encoding.ASCII.GetBytes(IO.File.ReadAllText(Root & "/a.txt")).Sum(Function(b) CInt(b))), pelritoUtils.GetFileCheckSum(sFile))
        Assert.Equal(91, pelritoUtils.GetStringCheckSum("AB"))

        ' The file already exists, so MkUnique inserts "(1)" before the extension. Separators are
        ' normalised so either slash form passes.
        Assert.Equal(Root & "/a(1).txt", pelritoUtils.MkUnique(sFile).Replace("\", "/"))
        Assert.Matches("a\(\d{2}[A-Za-z]{3}\d{6}\)\.txt$", pelritoUtils.MkTimeStampedUnique(sFile))
        Assert.True(pelritoUtils.CopyFile(sFile, Root & "\b.txt"))
        Assert.True(pelritoUtils.RenameFile(Root & "\b.txt", Root & "\c.txt"))
        ' Moving into a folder keeps the file name, so the file arrives as moved\c.txt.
        Assert.True(pelritoUtils.MoveFile(Root & "\c.txt", Root & "\moved"))
        Assert.Equal(pelritoUtils.ReadCompleteFile(sFile), IO.File.ReadAllText(Root & "/moved/c.txt"))
        Assert.Equal(-1, pelritoUtils.FileCopyAll(Root, "*.txt", Root & "\copies"))
        Assert.True(pelritoUtils.MoveFiles(Root & "\copies", "*.txt", Root & "\moved"))
        ' Root held only a.txt at the copy step, so copies gets a.txt. Moving it leaves moved with
        ' c.txt and a.txt, giving 2, and copies with 0.
        Assert.Equal({2, 0}, {pelritoUtils.GetFileCount(Root & "\moved", "*.txt"), pelritoUtils.GetFileCount(Root & "\copies", "*.txt")})
        Assert.True(pelritoUtils.DeleteFiles(Root & "\moved", "*.txt"))
        Assert.True(pelritoUtils.DeleteFile(sFile))
        ' GetFileLength reports -1 for a file that no longer exists.
        Assert.Equal({0, -1}, {pelritoUtils.GetFileCount(Root & "\moved", "*.txt"), CInt(pelritoUtils.GetFileLength(sFile))})
    End Sub

    <Fact>
    Public Sub FoldersAndJobPathsFollowRedirectAndConfig()
        Assert.Equal(Root, pelritoUtils.GetMyDaldarixFolder())
        ' With no config overrides, every folder is derived from Root. Form files get the .JSN
        ' extension.
        Assert.Equal({Root & "\DesktopData", Root & "\DesktopData\ImageLibrary", Root & "\DesktopData\PostProLibrary", Root & "\Forms", Root & "\Forms\Trees.JSN", Root & "\temp"},
                     {pelritoUtils.GetMyDaldarixDesktopDataFolder(), pelritoUtils.GetMyDaldarixDesktopImageLibraryFolder(), pelritoUtils.GetMyDaldarixDesktopPostProFolder(), pelritoUtils.GetMyDaldarixFormsFolder(), pelritoUtils.GetFormFilePath("Trees"), pelritoUtils.GetTempFolder()})
        pelritoUtils.SetConfigSetting("DESKTOPDATAFOLDER", Root & "\Data")
        pelritoUtils.SetConfigSetting("DESKTOPFORMSFOLDER", Root & "\MyForms")
        Assert.Equal({Root & "\Data", Root & "\MyForms\Trees.JSN"}, {pelritoUtils.GetMyDaldarixDesktopDataFolder(), pelritoUtils.GetFormFilePath("Trees")})
        ' The mapping folder is not affected by the two overrides above.
        Assert.Equal(Root & "\OS Data", pelritoUtils.GetMyMappingDeskTopFolder())

        Dim sJob As String = pelritoUtils.GetJobPath("Survey~2")
        ' A job path is MobileData\<name>\<name>.JFL.
        Assert.Equal(Root & "\MobileData\Survey~2\Survey~2.JFL", sJob)
        ' Here everything from "~" onward is dropped from the job name.
        Assert.Equal("Survey", pelritoUtils.FormatedJobName(sJob))
        IO.Directory.CreateDirectory(Root & "/MobileData/Survey~2")
        pelritoUtils.WriteCompleteFile(sJob, "JOB:""Survey"",CLIENT:""Acme""," & Environment.NewLine & "FOID:""1""")
        pelritoUtils.SetConfigSetting("CURRENTJOB", sJob)
        ' GetJobHeader reads the field from the job file named by the CURRENTJOB config setting,
        ' so that setting must be written first.
        Assert.Equal("Acme", pelritoUtils.GetJobHeader("CLIENT"))
        Assert.Equal("New", pelritoUtils.GetJobStatus(sJob))
        pelritoUtils.WriteCompleteFile(IO.Path.ChangeExtension(sJob, ".STS"), "")
        Assert.Equal("Ongoing", pelritoUtils.GetJobStatus(sJob))
        pelritoUtils.WriteCompleteFile(IO.Path.ChangeExtension(sJob, ".FIN"), "")
        ' The .STS file is still present here, so a .FIN file takes precedence and the status
        ' reads Finished.
        Assert.Equal("Finished", pelritoUtils.GetJobStatus(sJob))
    End Sub

    <Fact>
    Public Sub DatesAndIdentifiers()
        Dim d As New DateTime(2021, 3, 4, 5, 6, 7)
        ' StandardURLDate puts the month first, unlike StandardDate.
        Assert.Equal({"04/03/2021", "04/03/2021 05:06:07", "2021-03-04 05:06:07", "04Mar21", "04Mar21", "050604Mar21", "03/04/2021 05:06:07"},
                     {pelritoUtils.StandardDate(d, False), pelritoUtils.StandardDate(d, True), pelritoUtils.SQLDate(d, True), pelritoUtils.ShortReadableDate(d), pelritoUtils.LongReadableDate(d), pelritoUtils.ShortReadableTimeAndDate(d), pelritoUtils.StandardURLDate(d)})
        Assert.Matches("^\d{4}$", pelritoUtils.GeneratePIN("Acme", "Bob"))
        ' Company and user inputs are case-insensitive for the PIN.
        Assert.Equal(pelritoUtils.GeneratePIN("Acme", "Bob"), pelritoUtils.GeneratePIN("ACME", "bob"))
        Assert.Matches("^\d{4}$", pelritoUtils.GeneratePIN("Acme", "Łukasz"))
        Assert.True(pelritoUtils.GenerateStartingFOID() > 200000000)
    End Sub

    <Fact>
    Public Sub JobFilesAreEncryptedAndDecrypted()
        Dim sJob As String = Root & "\job.JFL"
        Dim sRecord As String = "{JOB:""Survey"",CLIENT:""Acme""}"
        pelritoUtils.WriteCompleteFile(sJob, sRecord)
        ' Decrypting a file that is still plain text fails. Encrypting it twice fails on the
        ' second call, and the round trip restores the exact text.
        Assert.False(pelritoUtils.DecryptJFL(sJob))
        Assert.True(pelritoUtils.EncryptJFL(sJob))
        Assert.DoesNotContain("Acme", IO.File.ReadAllText(Root & "/job.JFL"))
        Assert.False(pelritoUtils.EncryptJFL(sJob))
        Assert.True(pelritoUtils.DecryptJFL(sJob))
        Assert.Equal(sRecord, pelritoUtils.ReadCompleteFile(sJob))
    End Sub

    <Fact>
    Public Sub ScreenColourAndTextHelpers()
        ' An unknown colour name falls back to Yellow.
        Assert.Equal({Drawing.Color.Teal, Drawing.Color.FromArgb(&HFF, &H50, &H0), Drawing.Color.Yellow}, {pelritoUtils.GetColorFromName("Teal"), pelritoUtils.GetColorFromName("Daldarix"), pelritoUtils.GetColorFromName("Mauve")})
        ' "½" becomes " 1/2", accented vowels lose their accents, and the en dash becomes "-".
        Assert.Equal(" 1/2 a-o", pelritoUtils.ReplaceExtendedChars("½ á–ó"))
        ' The text is wrapped in single quotes, with any embedded quote doubled.
        Assert.Equal({"'O''Neil'", "'Oak'"}, {pelritoUtils.sqlTextDelim("O'Neil"), pelritoUtils.sqlTextDelim("Oak")})
        Assert.Equal({True, False}, {pelritoUtils.ContainsUnicodeCharacter("Café"), pelritoUtils.ContainsUnicodeCharacter("Cafe")})
        Assert.Equal({"Fix", "TS Fix", "No Fix"}, {pelritoUtils.FixTypeDesc(4), pelritoUtils.FixTypeDesc(101), pelritoUtils.FixTypeDesc(0)})
        Assert.Equal(Screen.PrimaryScreen.WorkingArea.Width > Screen.PrimaryScreen.WorkingArea.Height, pelritoUtils.isLandscape())
        Assert.False(pelritoUtils.hasKeyboard())
        ' With no argument the factor is 1, so pixels(10) stays 10.
        Assert.Equal({1, 3, 10}, {pelritoUtils.PixFactor(), pelritoUtils.PixFactor(3), pelritoUtils.pixels(10)})
        Assert.Equal(Screen.PrimaryScreen.WorkingArea.Height, pelritoUtils.GetAppArea(True))
        pelritoUtils.SetConfigSetting("SCREENSIZE", "800,600")
        ' A SCREENSIZE setting of "800,600" supplies the width for False and the height for True,
        ' replacing the screen's working area.
        Assert.Equal({800, 600}, {pelritoUtils.GetAppArea(False), pelritoUtils.GetAppArea(True)})
    End Sub

End Class
