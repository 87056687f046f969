Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports InspectionMetrics.Stubs

' Drives MainForm as a user does, against the SQL Server stand-in loaded with TestData.sql.
Public Class MainFormTests
    Implements IDisposable

    ''' <summary>
    ''' The tests pick this date and expect five grid rows for it, one for each of E1 to E5.
    ''' </summary>
    Private ReadOnly Day As New DateTime(2024, 3, 4)
    ''' <summary>
    ''' Port 0 lets the system choose a free port. Start loads both SQL files into a new in-memory
    ''' database, so each instance of this class begins with the same rows. The paths are resolved
    ''' from the current directory.
    ''' </summary>
    Private ReadOnly server As TcpListener = SqlServerStandIn.Start(0, "../../../../stubs/M1_PRODUCTION.sql", "../../../TestData.sql")
    Private ReadOnly form As MainForm
    Private ReadOnly startMessages As List(Of String)
    ' The main form and every dialog seen, disposed at the end: Mono fails when it finalizes them.
    Private ReadOnly forms As New List(Of Form)

    Public Sub New()
        ' The connection string is built from the port actually bound. Connect Timeout=2 keeps the
        ' unreachable-server test short. It is set before the form is built, because the start
        ' test expects the first load to reach this server without any message.
        Global.InspectionMetrics.My.MySettings.Default("ConnectionString") = "Data Source=127.0.0.1," & CType(server.LocalEndpoint, IPEndPoint).Port & ";User ID=sa;Password=test;Pooling=false;Connect Timeout=2"
        form = New MainForm()
        forms.Add(form)
        ' Show runs inside Run, so a message box raised during the first load is recorded and
        ' closed and cannot block the constructor.
        startMessages = Run(AddressOf form.Show)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms are disposed newest first, so dialogs go before the main form. The server is
        ' stopped last.
        For i = forms.Count - 1 To 0 Step -1
            forms(i).Dispose()
        Next
        server.Stop()
    End Sub

    <Fact>
    Public Sub StartShowsVersionTitleAndTodaysRows()
        Assert.Equal("Inspection Metrics - v" & Global.InspectionMetrics.My.MySettings.Default.Version, form.Text)
        Assert.Empty(startMessages)
        ' Single fails unless exactly one row is shown when the form starts.
        Assert.Equal(Today, Grid().Rows.Cast(Of DataRow)().Single()("EntryDate"))
    End Sub

    <Fact>
    Public Sub ChosenDayShowsPercentByRuleAndRefreshShowsNewEntries()
        ' Setting the picker alone must reload the grid, because Percents is read straight after.
        Control(Of DateTimePicker)(form, "DateTimePicker1").Value = Day
        ' E1 frequency 1, E2 completed 0, E3 35 \ 10 = 3 expected, E4 2 of 1 capped, E5 no instruction
        Assert.Equal({"100.00%", "100.00%", "33.33%", "100.00%", "0.00%"}, Percents())
        ' E3 records a second inspection of the same job operation.
        Using connection As New SqlConnection(Global.InspectionMetrics.My.MySettings.Default.ConnectionString),
              command As New SqlCommand("INSERT INTO uInspectionResults SELECT @Created, uaaEmployeeID, uaaJobID, uaaJobOperationID, uaaPartID FROM uInspectionResults WHERE uaaEmployeeID = @Employee", connection)
            ' 14:00 on Day keeps the copy inside the chosen day. E3 goes from 1 to 2 of 3 expected
            ' entries, and 2 / 3 gives 66.67%.
            command.Parameters.AddWithValue("@Created", Day.AddHours(14))
            command.Parameters.AddWithValue("@Employee", "E3")
            connection.Open()
            command.ExecuteNonQuery()
        End Using
        ' The refresh must show no message box.
        Assert.Empty(Run(Sub() Control(Of Button)(form, "btnRefresh").PerformClick()))
        Assert.Equal({"100.00%", "100.00%", "66.67%", "100.00%", "0.00%"}, Percents())
    End Sub

    <Fact>
    Public Sub ExportWritesGridWithPercentAndRefusesEmptyGrid()
        Dim picker = Control(Of DateTimePicker)(form, "DateTimePicker1")
        Dim export = Sub() Control(Of Button)(form, "btnExportCSV").PerformClick()
        Dim file = NewCsvFile()
        picker.Value = Day
        ' The save dialog gets the temporary path, and the only message expected is the success
        ' box.
        Assert.Equal({"Data exported successfully!"}, Run(export, Sub(dialog) Answer(dialog, "Save", file)))
        Dim lines = IO.File.ReadAllLines(file)
        ' Each line ends with a comma, so the header has nine names followed by a trailing
        ' separator.
        Assert.Equal("EntryDate,uaaEmployeeID,uaaJobID,uaaJobOperationID,PartID,Frequency,CompletedQty,TotalEntries,PercentCompleted,", lines(0))
        ' There is a header plus five data rows.
        Assert.Equal(6, lines.Length)
        Assert.Contains(lines, Function(line) line.EndsWith(",E3,J2,20,P2,10,35,1,33.33%,"))
        ' This date has no rows. The message appears before any save dialog opens, so no answers
        ' are passed.
        picker.Value = New DateTime(2024, 3, 6)
        Assert.Equal({"No data to export!"}, Run(export))
    End Sub

    <Fact>
    Public Sub ExportDateRangeWritesRawRowsOfChosenDaysAndNothingWhenCancelled()
        Dim export = Sub() Control(Of Button)(form, "btnExportDateRange").PerformClick()
        Dim chooseDays = Sub(dialog As Form)
                             Control(Of DateTimePicker)(dialog, "dtpStartDate").Value = Day
                             ' ExportDateForm hands on only the date parts, so the 09:00 time is
                             ' dropped and the range covers Day and the following day.
                             Control(Of DateTimePicker)(dialog, "dtpEndDate").Value = Day.AddDays(1).AddHours(9)
                             Control(Of Button)(dialog, "btnExport").PerformClick()
                         End Sub
        Dim file = NewCsvFile()
        ' Cancelling the save dialog must produce neither a message nor an export.
        Assert.Empty(Run(export, chooseDays, Sub(dialog) Answer(dialog, "Cancel")))
        Assert.Equal({"Data exported successfully for the selected date range!"}, Run(export, chooseDays, Sub(dialog) Answer(dialog, "Save", file)))
        Dim lines = IO.File.ReadAllLines(file)
        Assert.Equal("EntryDate,uaaEmployeeID,uaaJobID,uaaJobOperationID,PartID,Frequency,CompletedQty,TotalEntries,", lines(0))
        ' Five rows on Day and one on the following day are expected. They are sorted first,
        ' because the export's row order is not asserted.
        Assert.Equal({Day, Day, Day, Day, Day, Day.AddDays(1)}, lines.Skip(1).Select(Function(line) DateTime.Parse(line.Split(","c)(0))).OrderBy(Function(entryDate) entryDate))
    End Sub

    <Fact>
    Public Sub UnreachableServerShowsErrorsAndGridKeepsRows()
        ' Once the listener is stopped, each connection attempt fails within the two-second
        ' timeout.
        server.Stop()
        Assert.StartsWith("Error: ", Run(Sub() Control(Of Button)(form, "btnRefresh").PerformClick()).Single())
        ' The single row loaded at start stays in the grid.
        Assert.Equal(1, Grid().Rows.Count)
        ' Both dialogs are answered, and the only message expected is the export error.
        Assert.StartsWith("Error exporting data: ", Run(Sub() Control(Of Button)(form, "btnExportDateRange").PerformClick(),
                                                        Sub(dialog) Control(Of Button)(dialog, "btnExport").PerformClick(),
                                                        Sub(dialog) Answer(dialog, "Save", NewCsvFile())).Single())
    End Sub

    Private Function Grid() As DataTable
        Return CType(Control(Of DataGridView)(form, "DataGridView1").DataSource, DataTable)
    End Function

    Private Function Percents() As IEnumerable(Of Object)
        ' Rows are ordered by employee, so the percents line up with E1 to E5.
        Return Grid().Rows.Cast(Of DataRow)().OrderBy(Function(row) row("uaaEmployeeID")).Select(Function(row) row("PercentCompleted"))
    End Function

    Private Shared Function NewCsvFile() As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".csv")
    End Function

    Private Shared Function Control(Of T As Control)(parent As Control, name As String) As T
        ' Nested controls are searched too. Single throws if the name is missing or appears more
        ' than once.
        Return CType(parent.Controls.Find(name, True).Single(), T)
    End Function

    ' Runs the action while a timer answers each dialog that the program opens: a message box is
    ' read and closed, any other dialog gets the next answer. Returns the messages shown.
    Private Function Run(action As Action, ParamArray answers As Action(Of Form)()) As List(Of String)
        Dim messages As New List(Of String)
        Dim pending As New Queue(Of Action(Of Form))(answers)
        ' The timer fires while a modal dialog runs its own message loop inside action, which is
        ' how it reaches those dialogs.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    ' Forms already in the list are skipped, so each dialog is handled only once.
                    For Each dialog In Application.OpenForms.Cast(Of Form)().Except(forms).ToList()
                        forms.Add(dialog)
                        ' Only message box forms have this non-public field. It holds the text
                        ' being shown.
                        Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If text Is Nothing Then
                            ' Answered after this tick, so that the timer ticks on in the dialogs that the answer opens.
                            Dim answer = pending.Dequeue()
                            dialog.BeginInvoke(Sub() answer(dialog))
                        Else
                            messages.Add(text.GetValue(dialog))
                            dialog.Close()
                        End If
                    Next
                End Sub
            timer.Start()
            ' Action returns only after every dialog it opened has been closed.
            action()
        End Using
        Return messages
    End Function

    ' The save dialog: its file-name box holds the preset name ExportedData….csv.
    Private Shared Sub Answer(dialog As Form, button As String, Optional file As String = Nothing)
        Dim controls = AllControls(dialog)
        ' The preset name identifies the file-name box. Setting its text to a full path saves to
        ' that path.
        If file IsNot Nothing Then controls.OfType(Of ComboBox)().First(Function(box) box.Text.StartsWith("ExportedData")).Text = file
        ' The button is chosen by its caption, such as Save or Cancel.
        controls.OfType(Of Button)().First(Function(candidate) candidate.Text = button).PerformClick()
    End Sub

    Private Shared Function AllControls(parent As Control) As List(Of Control)
        ' The search is recursive and depth first, with each parent listed before its children.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(child) AllControls(child).Prepend(child)).ToList()
    End Function

End Class
