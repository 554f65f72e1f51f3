' frmImport through its controls, and brisaZo.exe /S:AUTO (jobs B1-B3), on log files that
' galroTix.exe wrote.
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BrisaZoTests

    Private mLogFolder As String

    <OneTimeSetUp>
    Public Sub MakeLogFiles()
        Dim strPath As String = pNewRunFolder()
        pWriteSetting(strPath, "iniSettinglo.txt", pQUIET.Concat({"DISK_OTHER_LIMIT_GB:100000"}).ToArray())
        pRunGalroTix(strPath)
        mLogFolder = Path.Combine(strPath, "Log", Now.ToString("yyyyMM"))
    End Sub

    <SetUp>
    Public Sub SetUp()
        ' The counts below are totals in the database under pPathBase, so each test relies on
        ' pCleanBase having run first.
        pCleanBase()
    End Sub

    ''' <summary>
    ''' The form is returned still open, so the caller can read lstLog and must close it.
    ''' </summary>
    Private Function Import(ByVal strFolder As String) As brisaZo.frmImport
        Dim frm As New brisaZo.frmImport
        pShow(frm)
        pCtrl(Of TextBox)(frm, "txtFolderImport").Text = strFolder
        pClick(frm, "cmdImport")
        Return frm
    End Function

    ''' <summary>
    ''' The table name is joined into the SQL as it stands; only fixed names are passed.
    ''' </summary>
    Private Function Count(ByVal strTable As String) As Integer
        Return CInt(pScalar(Path.Combine(pPathBase, "Setting", "datGalroTixAll.MDB"), "SELECT COUNT(*) FROM " & strTable))
    End Function

    ''' <summary>
    ''' A data line is any line of the first matching log file that does not start with "#".
    ''' </summary>
    Private Function DataLines(ByVal strKind As String) As Integer
        Dim strFile As String = Directory.GetFiles(mLogFolder, "*_" & strKind & "_*.csv")(0)
        Return File.ReadAllLines(strFile).Count(Function(s) Not s.StartsWith("#"))
    End Function

    <Test>
    Public Sub B1_DroppedFolderKeptWithTheWindowPosition()
        Dim frm As New brisaZo.frmImport
        pShow(frm)
        Dim txt As TextBox = pCtrl(Of TextBox)(frm, "txtFolderImport")
        pDrop(txt, mLogFolder)
        Assert.That(txt.Text, [Is].EqualTo(mLogFolder))
        frm.Location = New Drawing.Point(123, 45)
        ' Closing the first form must store the folder and position, because the second instance
        ' reads them back.
        frm.Close()
        frm = New brisaZo.frmImport
        pShow(frm)
        Assert.That(pCtrl(Of TextBox)(frm, "txtFolderImport").Text, [Is].EqualTo(mLogFolder))
        Assert.That(frm.Location, [Is].EqualTo(New Drawing.Point(123, 45)))
        frm.Close()
    End Sub

    <Test>
    Public Sub B1_DroppedFileRefused()
        Dim frm As New brisaZo.frmImport
        pShow(frm)
        Dim txt As TextBox = pCtrl(Of TextBox)(frm, "txtFolderImport")
        ' Dropping one file and dropping two folders are each refused with one dialog, so two
        ' messages are expected and the text box stays empty.
        Dim lstMsg As List(Of String) = pAnswerDialogs(Sub()
                                                           pDrop(txt, Directory.GetFiles(mLogFolder)(0))
                                                           pDrop(txt, mLogFolder, mLogFolder)
                                                       End Sub)
        Assert.That(lstMsg.Count, [Is].EqualTo(2))
        Assert.That(txt.Text, [Is].Empty)
        frm.Close()
    End Sub

    <Test>
    Public Sub B2_LogFilesImportedOnceWithHistory()
        Dim frm As brisaZo.frmImport = Import(mLogFolder)
        Assert.That(Count("T_BASE"), [Is].EqualTo(DataLines("logBase")))
        Assert.That(Count("T_DISK"), [Is].EqualTo(DataLines("logDisk")))
        Assert.That(pQuery(Path.Combine(pPathBase, "Setting", "datGalroTixAll.MDB"), "SELECT OverDriveC_GBflg, OverDriveC_Parflg, OverDriveOther_GBflg, OverDriveOther_Parflg FROM T_BASE")(0),
                    [Is].EqualTo({"0", "0", "1", "0"}))
        Dim lstNames As List(Of Object()) = pQuery(Path.Combine(pPathBase, "Setting", "datGalroTixAll.MDB"), "SELECT file_name FROM HIS_IMPORT_FILE ORDER BY file_name")
        ' The history keeps names upper-cased, so the folder's names are upper-cased and sorted
        ' ordinally to match ORDER BY.
        Assert.That(lstNames.Select(Function(r) r(0)), [Is].EqualTo(Directory.GetFiles(mLogFolder).Select(Function(f) Path.GetFileName(f).ToUpper).OrderBy(Function(f) f, StringComparer.Ordinal)))
        Assert.That(pCtrl(Of ListBox)(frm, "lstLog").Items.Cast(Of String).Any(Function(s) s.Contains("File : ")), [Is].True)
        ' A second import of the same folder must leave both counts unchanged, since its files are
        ' already in HIS_IMPORT_FILE.
        pClick(frm, "cmdImport")
        Assert.That(Count("T_BASE"), [Is].EqualTo(DataLines("logBase")))
        Assert.That(Count("T_DISK"), [Is].EqualTo(DataLines("logDisk")))
        frm.Close()
    End Sub

    <Test>
    Public Sub B3_AutoImportsAndCloses()
        Dim strPath As String = pNewRunFolder()
        ' The new run folder gets its own Setting database, and the ini supplies the folder that
        ' /S:AUTO imports without any clicks.
        pWriteSetting(strPath, "brisaZo_frmImport.ini", "FOLDER_IMPORT:" & mLogFolder)
        pRun(strPath, "brisaZo.exe", "/S:AUTO")
        Assert.That(pScalar(Path.Combine(strPath, "Setting", "datGalroTixAll.MDB"), "SELECT COUNT(*) FROM T_BASE"), [Is].EqualTo(DataLines("logBase").ToString))
    End Sub

    <Test>
    Public Sub Rule_FileNameNotInThreePartsSkipped()
        Dim strFolder As String = pNewFolder()
        ' "yyyyMMdd_logBase.csv" splits into two parts at "_", not three, so neither a data row
        ' nor a history row may appear.
        File.Copy(Directory.GetFiles(mLogFolder, "*_logBase_*.csv")(0), Path.Combine(strFolder, Now.ToString("yyyyMMdd") & "_logBase.csv"))
        Import(strFolder).Close()
        Assert.That(Count("T_BASE") + Count("HIS_IMPORT_FILE"), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub Rule_MissingFolderReported()
        ' The log must hold both the error text and the missing path.
        Dim frm As brisaZo.frmImport = Import("/nonexistent_folder")
        Dim lstLog As String() = pCtrl(Of ListBox)(frm, "lstLog").Items.Cast(Of String).ToArray()
        Assert.That(lstLog, Has.Some.EqualTo("ERR:フォルダが存在しない."))
        Assert.That(lstLog, Has.Some.Contains("/nonexistent_folder"))
        frm.Close()
    End Sub

End Class
