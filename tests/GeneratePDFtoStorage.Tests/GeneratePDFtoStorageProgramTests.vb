Imports System.Configuration
Imports System.Data.Common
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports GeneratePDFtoStorageCommon
Imports GeneratePDFtoStorageProgram
Imports R_BackEnd
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The batch of GeneratePDFtoStorageProgram through its own Sub Main, in this process, on the SQL Server
''' stand-in database made from db/: each test puts its e-forms in with SQL, runs Main and reads the lines it
''' printed, the PDFs and what was stored.
''' </summary>
Public Class GeneratePDFtoStorageProgramTests

    ''' <summary>
    ''' Format for one waiting e-form header. {0} is the transaction code and {1} the reference
    ''' number. {2} goes into the SQL as written, so callers pass a quoted user such as 'U01' or a
    ''' bare NULL. CSTORAGE_ID is left empty, which is what makes the row count as waiting.
    ''' </summary>
    Private Const C_EFORM As String = "INSERT INTO BPT_TRANSACTION_HD (CPROPERTY_ID, CTRANSACTION_CODE, CREFERENCE_NO, CREFERENCE_DATE, CUSER_ID, CLANG_ID, CTENANT_NAME, CUNIT_ID) VALUES ('P01', '{0}', '{1}', '20250301', {2}, 'EN', 'Coffee Corner', 'L1-05')"
    ''' <summary>
    ''' MissingLayout_EndsTheRun moves this file away while a 110040 e-form waits and then expects
    ''' C_NOT_EXIST, so it is the layout that code's PDF needs.
    ''' </summary>
    Private Const C_LAYOUT As String = "C:\SELLAREL_PLATFORM\GeneratePDFtoStorage\Report\BPR00100OvertimeRequestReport.rpt"
    ''' <summary>
    ''' The one line Main prints when a run ends for want of a layout. It is expected both for an
    ''' unknown transaction code and for a layout file that is gone.
    ''' </summary>
    Private Const C_NOT_EXIST As String = "Report File not exist"

    ''' <summary>
    ''' Main is reached as this assembly's EntryPoint. Its private shared list field is also reached
    ''' here by reflection.
    ''' </summary>
    Private Shared ReadOnly _oProgram As Assembly = GetType(GeneratePDFtoStorageCLS).Assembly
    ''' <summary>
    ''' Shared because xUnit builds a new instance for each test; with parallelization off, the
    ''' one-time setup below runs once per run.
    ''' </summary>
    Private Shared _lReady As Boolean

    ''' <summary>
    ''' Once per run the tests' folder becomes the working folder (database and layouts are there) and the database
    ''' is made anew; before each test no e-form waits.
    ''' </summary>
    Public Sub New()
        ' Only the first instance of the run does this part; every later test skips it.
        If Not _lReady Then
            Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
            ' Deletes the database file named by the connection string's Data Source, so the run
            ' starts from a database made anew.
            File.Delete(CStr(ConnectionPart("Data Source")))
            _lReady = True
        End If
        ' Runs before every test and removes only e-forms not yet stored (CSTORAGE_ID NULL or
        ' empty). Stored rows stay, which is why each test uses its own reference prefix (A-, B-,
        ' D-, ...): StorageId's Single then still finds exactly one row.
        Exec("DELETE FROM BPT_TRANSACTION_HD WHERE ISNULL(CSTORAGE_ID, '') = ''")
    End Sub

#Region "Tests"
    <Fact>
    Public Sub Batch_WritesAndStoresOnePdfPerEForm()
        ' Three e-forms with three different codes. A-0001 gets one work item and one approver,
        ' and A-0003 gets a work item with quantity and description, so each PDF has its own data
        ' to check.
        Exec(String.Format(C_EFORM, "110010", "A-0001", "'U01'"))
        Exec("INSERT INTO BPT_TRANSACTION_WORKLIST (CPROPERTY_ID, CTRANSACTION_CODE, CREFERENCE_NO, ISEQ_NO, CWORK_ITEM_LIST) VALUES ('P01', '110010', 'A-0001', 1, 'Ceiling')")
        Exec("INSERT INTO BPT_TRANSACTION_APPROVAL (CPROPERTY_ID, CTRANSACTION_CODE, CREFERENCE_NO, ISEQ_NO, CAPPROVER_NAME) VALUES ('P01', '110010', 'A-0001', 1, 'Bob')")
        Exec(String.Format(C_EFORM, "110040", "A-0002", "'U01'"))
        Exec(String.Format(C_EFORM, "110020", "A-0003", "'U01'"))
        Exec("INSERT INTO BPT_TRANSACTION_WORKLIST (CPROPERTY_ID, CTRANSACTION_CODE, CREFERENCE_NO, ISEQ_NO, CWORK_ITEM_LIST, IQTY, CDESCRIPTION) VALUES ('P01', '110020', 'A-0003', 1, 'Chair', 4, 'Oak chairs')")

        Dim laLines As String() = RunMain()

        ' Main prints one line per PDF it wrote: a full path, of which only the file name is
        ' compared. The order follows the e-forms: A-0001, A-0002, A-0003.
        Assert.Equal({PdfName("A-0001"), PdfName("A-0002"), PdfName("A-0003")}, laLines.Select(Function(x) Path.GetFileName(x)))
        ' PdfText returns the raw page content, where shown strings sit inside parentheses, hence
        ' "(Bob)" and not "Bob". The label strings check that the header captions were filled in.
        Assert.All({"(Fit-Out Working Permit)", "(H_eReferenceNo: Reference No.)", "(A-0001)", "(Ceiling)", "(Bob)"}, Sub(x) Assert.Contains(x, PdfText(laLines(0))))
        Assert.All({"(Overtime Request)", "(H_Zone: Zone)", "(A-0002)"}, Sub(x) Assert.Contains(x, PdfText(laLines(1))))
        Assert.All({"(Fit-Out Goods Permit)", "(H_QTY: Qty)", "(Chair)", "(4)", "(Oak chairs)"}, Sub(x) Assert.Contains(x, PdfText(laLines(2))))
        ' Only A-0001 and A-0002 are looked up in R_STORAGE; i = 0 and 1 build 'A-0001' and
        ' 'A-0002' below.
        For i As Integer = 0 To 1
            ' Joining on CSTORAGE_ID proves the header row was linked to its stored file. Single
            ' fails if no file or more than one was linked.
            Dim loFile As StoredFile = Query(Of StoredFile)("SELECT S.CDATA_TYPE, S.CKEY02, S.OFILE FROM R_STORAGE S INNER JOIN BPT_TRANSACTION_HD H ON H.CSTORAGE_ID = S.CSTORAGE_ID WHERE H.CREFERENCE_NO = 'A-000" & (i + 1) & "'").Single()
            Assert.Equal({"BPT_TRANSACTION_HD", "A-000" & (i + 1)}, {loFile.CDATA_TYPE, loFile.CKEY02})
            ' The stored bytes must equal the file Main wrote and printed.
            Assert.Equal(File.ReadAllBytes(laLines(i)), loFile.OFILE)
        Next
    End Sub

    <Fact>
    Public Sub UnknownTransactionCode_EndsTheRun()
        ' 119999 has no layout. The run ends there with the single line C_NOT_EXIST, so B-0002
        ' behind it, though valid, is never printed or stored.
        Exec(String.Format(C_EFORM, "119999", "B-0001", "'U01'"))
        Exec(String.Format(C_EFORM, "110040", "B-0002", "'U01'"))

        Assert.Equal({C_NOT_EXIST}, RunMain())
        ' StorageId turns a NULL CSTORAGE_ID into "", so this asserts that B-0002 was left
        ' waiting.
        Assert.Equal("", StorageId("B-0002"))
    End Sub

    <Fact>
    Public Sub MissingLayout_EndsTheRun()
        Exec(String.Format(C_EFORM, "110040", "C-0001", "'U01'"))

        ' The layout is renamed away and restored in Finally even if the assert fails; otherwise
        ' every later test using 110040 would also lose its layout.
        MoveFile(C_LAYOUT, C_LAYOUT & ".away")
        Try
            Assert.Equal({C_NOT_EXIST}, RunMain())
        Finally
            MoveFile(C_LAYOUT & ".away", C_LAYOUT)
        End Try
        Assert.Equal("", StorageId("C-0001"))
    End Sub

    <Fact>
    Public Sub NothingEntry_EndsTheLoop()
        Exec(String.Format(C_EFORM, "110040", "D-0001", "'U01'"))
        Exec(String.Format(C_EFORM, "110040", "D-0002", "'U01'"))
        ' The list read from the database holds no Nothing; Main keeps the list it has when reading it fails, so the
        ' list procedure is made to fail and the list is set here.
        _oProgram.GetType("GeneratePDFtoStorageProgram.GeneratePDFtoStorageProgram").GetField("_goReportParam", BindingFlags.NonPublic Or BindingFlags.Static).
            SetValue(Nothing, New List(Of EngineParameterDTO) From {EForm("D-0001"), Nothing, EForm("D-0002")})
        ' Replaces the list procedure with one that selects from a missing table, so Main fails to
        ' read the list and goes on with the list set above: D-0001, Nothing, D-0002.
        Exec("CREATE PROCEDURE RSP_BP_GET_EFORM_STORAGE_LIST AS BEGIN SELECT CPROPERTY_ID FROM NO_SUCH_TABLE END")
        Try
            ' Only D-0001 is printed: the Nothing entry ends the loop before D-0002.
            Assert.Equal({PdfName("D-0001")}, RunMain().Select(Function(x) Path.GetFileName(x)))
        Finally
            ' Restores the schema's own procedure. EFORM.sql, found in the connection string's
            ' Schema folder, is split into batches at "GO" lines, and the single batch creating
            ' this procedure is run again. Single throws if none or several match.
            Exec(Split(File.ReadAllText(Path.Combine(CStr(ConnectionPart("Schema")), "EFORM.sql")), vbLf & "GO").
                 Single(Function(x) x.Contains("CREATE PROCEDURE RSP_BP_GET_EFORM_STORAGE_LIST")))
        End Try
        ' D-0001 was stored and D-0002 was not, matching the one printed line.
        Assert.NotEqual("", StorageId("D-0001"))
        Assert.Equal("", StorageId("D-0002"))
    End Sub

    <Fact>
    Public Sub FailedSave_DoesNotStopTheNextEForm()
        ' An e-form without a user: storage refuses a file that names no one who stored it.
        Exec(String.Format(C_EFORM, "110040", "E-0001", "NULL"))
        ' E-0002 follows the failing e-form and must still be printed and stored.
        Exec(String.Format(C_EFORM, "110040", "E-0002", "'U01'"))

        ' The lines hold both the PDF paths and the error line of the failed save.
        Dim laLines As String() = RunMain()

        ' The error for E-0001 names the CCREATE_BY column, which stays empty without a user.
        Assert.Contains(laLines, Function(x) x.Contains("CCREATE_BY"))
        ' Keeps only the lines ending in .pdf, so the error line drops out. Both PDFs are still
        ' written, the failed one included.
        Assert.Equal({PdfName("E-0001"), PdfName("E-0002")}, laLines.Where(Function(x) x.EndsWith(".pdf")).Select(Function(x) Path.GetFileName(x)))
        ' The refused save leaves E-0001 without a storage id, while E-0002 gets one.
        Assert.Equal("", StorageId("E-0001"))
        Assert.NotEqual("", StorageId("E-0002"))
    End Sub

    <Fact>
    Public Sub FailedFetch_DoesNotPrintThePreviousEForm()
        Exec(String.Format(C_EFORM, "110040", "G-0001", "'U01'"))
        ' Only G-0001 has an approver, so "(Gina)" can appear in G-0002's PDF only if data from
        ' the previous e-form carried over.
        Exec("INSERT INTO BPT_TRANSACTION_APPROVAL (CPROPERTY_ID, CTRANSACTION_CODE, CREFERENCE_NO, ISEQ_NO, CAPPROVER_NAME) VALUES ('P01', '110040', 'G-0001', 1, 'Gina')")
        Exec(String.Format(C_EFORM, "110040", "G-0002", "'U01'"))
        ' The approval list of the second e-form cannot be read.
        Exec("CREATE PROCEDURE RSP_BP_GET_EFORM_TRX_APPR_LIST @CPROPERTY_ID VARCHAR(20), @CREFERENCE_NO VARCHAR(30), @CTRANSACTION_CODE VARCHAR(10), @CUSER_ID VARCHAR(20), @CLANG_ID VARCHAR(10) AS BEGIN " &
             "IF @CREFERENCE_NO = 'G-0002' SELECT CPROPERTY_ID FROM NO_SUCH_TABLE ELSE SELECT CAPPROVER_NAME FROM BPT_TRANSACTION_APPROVAL WHERE CREFERENCE_NO = @CREFERENCE_NO END")
        ' From here on the replaced procedure fails for G-0002 only; other reference numbers still
        ' read BPT_TRANSACTION_APPROVAL.
        Try
            Dim laLines As String() = RunMain()

            Assert.Contains("(Gina)", PdfText(laLines(0)))
            ' G-0002's PDF is still printed (laLines(1)), but without G-0001's approver.
            Assert.DoesNotContain("(Gina)", PdfText(laLines(1)))
        Finally
            ' Puts back the schema's approval procedure the same way the list procedure is
            ' restored above.
            Exec(Split(File.ReadAllText(Path.Combine(CStr(ConnectionPart("Schema")), "EFORM.sql")), vbLf & "GO").
                 Single(Function(x) x.Contains("CREATE PROCEDURE RSP_BP_GET_EFORM_TRX_APPR_LIST")))
        End Try
    End Sub
#End Region

#Region "Helpers"
    ''' <summary>A stored file as R_STORAGE holds it.</summary>
    Public Class StoredFile
        ''' <summary>
        ''' The property names match the columns selected in Batch_WritesAndStoresOnePdfPerEForm:
        ''' CDATA_TYPE, CKEY02, OFILE.
        ''' </summary>
        Public Property CDATA_TYPE As String
        Public Property CKEY02 As String
        Public Property OFILE As Byte()
    End Class

    ''' <summary>Runs the program's Sub Main and returns the lines it printed.</summary>
    Private Shared Function RunMain() As String()
        ' Everything Main writes through Console goes into this writer for the whole call.
        Dim loOut As New StringWriter()
        Dim loConsole As TextWriter = Console.Out
        Console.SetOut(loOut)
        Try
            ' Invoke with a null argument list calls Main as a parameterless method, in this
            ' process and with this process's configuration and working folder.
            _oProgram.EntryPoint.Invoke(Nothing, Nothing)
        Finally
            ' The console is put back even when Main throws, so later output is not lost in a dead
            ' writer.
            Console.SetOut(loConsole)
        End Try
        ' Splitting on both CR and LF with empty entries removed turns "a\r\nb\r\n" into {"a",
        ' "b"}; blank printed lines are dropped too.
        Return loOut.ToString().Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Shared Function PdfName(pcReferenceNo As String) As String
        ' For A-0001 on 5 March 2025 this gives "EFORM-A-0001-05032025.pdf"; the date is today's,
        ' as when Main runs.
        Return "EFORM-" & pcReferenceNo & "-" & Today.ToString("ddMMyyyy") & ".pdf"
    End Function

    ''' <summary>The page contents of a PDF: its texts appear there as (text).</summary>
    Private Shared Function PdfText(pcPath As String) As String
        ' Pages are numbered from 1. Each page's content bytes are read as ASCII and joined, so
        ' tests search all pages at once.
        Dim loReader As New iTextSharp.text.pdf.PdfReader(pcPath)
        Return String.Concat(Enumerable.Range(1, loReader.NumberOfPages).Select(Function(x) Encoding.ASCII.GetString(loReader.GetPageContent(x))))
    End Function

    Private Shared Function EForm(pcReferenceNo As String) As EngineParameterDTO
        ' Matches a row inserted through C_EFORM with code 110040, user U01 and language EN for
        ' property P01.
        Return New EngineParameterDTO With {.CPROPERTY_ID = "P01", .CREFERENCE_NO = pcReferenceNo, .CTRANSACTION_CODE = "110040", .CUSER_ID = "U01", .CLANG_ID = "EN"}
    End Function

    Private Shared Function StorageId(pcReferenceNo As String) As String
        ' Single throws when the reference number is missing or repeated, which the per-test
        ' prefixes and the cleanup in New avoid.
        Return Query(Of String)("SELECT ISNULL(CSTORAGE_ID, '') FROM BPT_TRANSACTION_HD WHERE CREFERENCE_NO = '" & pcReferenceNo & "'").Single()
    End Function

    ''' <summary>Renames a file through the shell: under MONO_IOMAP=all Mono would rename the mapped folder path instead.</summary>
    Private Shared Sub MoveFile(pcFrom As String, pcTo As String)
        ' Runs mv directly (no shell execute) with each path in single quotes. WaitForExit makes
        ' sure the rename is done before Main runs.
        Using loMove As Process = Process.Start(New ProcessStartInfo("mv", "'" & pcFrom & "' '" & pcTo & "'") With {.UseShellExecute = False})
            loMove.WaitForExit()
        End Using
    End Sub

    Private Shared Function ConnectionPart(pcKey As String) As Object
        ' Parses the configured R_DefaultConnectionString and returns the value of one key, such
        ' as "Data Source" or "Schema".
        Return New DbConnectionStringBuilder() With {.ConnectionString = ConfigurationManager.ConnectionStrings("R_DefaultConnectionString").ConnectionString}(pcKey)
    End Function

    Private Shared Sub Exec(pcStatement As String)
        ' Each statement gets its own connection, which the Using closes.
        Dim loDb As New R_Db
        Using loConn As DbConnection = loDb.GetConnection()
            loDb.SqlExecNonQuery(pcStatement, loConn, False)
        End Using
    End Sub

    Private Shared Function Query(Of T)(pcQuery As String) As List(Of T)
        Dim loDb As New R_Db
        Using loConn As DbConnection = loDb.GetConnection()
            ' The list is built before the Using ends, so it is complete when the connection is
            ' disposed.
            Return loDb.SqlExecObjectQuery(Of T)(pcQuery, loConn, False)
        End Using
    End Function
#End Region

End Class
