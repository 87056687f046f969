Imports System.Data.SqlClient
Imports System.IO

Public Class MainForm

    Private connectionString As String = My.Settings.ConnectionString

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Display the application version in the title bar
        Dim version As String = My.Settings.Version
        Me.Text = "Inspection Metrics - v" & version

        LoadData(DateTime.Today)
    End Sub

    Private Sub LoadData(selectedDate As DateTime)
        ' Rows are grouped per day, employee, job and operation. Part, frequency and completed
        ' quantity are not grouping columns, so MAX picks one value for each group.
        Dim query As String = "
            SELECT 
    CONVERT(DATE, res.uaaCreatedDate) AS EntryDate,
    res.uaaEmployeeID,
    res.uaaJobID,
    res.uaaJobOperationID,
    MAX(res.uaaPartID) AS PartID,
    MAX(ins.uabFrequency) AS Frequency,
    MAX(job.jmoQuantityComplete) AS CompletedQty,
    COUNT(*) AS TotalEntries
FROM 
    [M1_PRODUCTION].[dbo].[uInspectionResults] AS res
LEFT JOIN 
    [M1_PRODUCTION].[dbo].[uInspectionInstructions] AS ins 
    ON res.uaaPartID = ins.uabPartID 
    AND res.uaaJobOperationID = ins.uabJobOperationID
LEFT JOIN 
    [M1_PRODUCTION].[dbo].[JobOperations] AS job 
    ON res.uaaJobID = job.jmoJobID 
    AND res.uaaJobOperationID = job.jmoJobOperationID
WHERE 
    CONVERT(DATE, res.uaaCreatedDate) = @SelectedDate
GROUP BY 
    CONVERT(DATE, res.uaaCreatedDate),
    res.uaaEmployeeID,
    res.uaaJobID,
    res.uaaJobOperationID
"

        Using connection As New SqlConnection(connectionString)
            Try
                connection.Open()
                Using command As New SqlCommand(query, connection)
                    ' Add the parameter to the query
                    command.Parameters.AddWithValue("@SelectedDate", selectedDate)

                    Dim dt As New DataTable()
                    Dim reader As SqlDataReader = command.ExecuteReader()
                    dt.Load(reader)

                    ' Ensure the "PercentCompleted" column exists as a string column
                    If Not dt.Columns.Contains("PercentCompleted") Then
                        ' The query returns no percentage column, so it is added after loading. It
                        ' holds formatted text, so the grid shows values such as 87.50%.
                        dt.Columns.Add("PercentCompleted", GetType(String))
                    End If

                    ' Loop through the DataTable rows and calculate the percentage for each Part
                    For Each row As DataRow In dt.Rows
                        ' Both joins are LEFT JOINs, so Frequency and CompletedQty are NULL when
                        ' no instruction or job operation row matches; they count as 0 here.
                        Dim frequency As Integer = If(IsDBNull(row("Frequency")), 0, Convert.ToInt32(row("Frequency")))
                        Dim completedQty As Integer = If(IsDBNull(row("CompletedQty")), 0, Convert.ToInt32(row("CompletedQty")))
                        Dim totalEntries As Integer = If(IsDBNull(row("TotalEntries")), 0, Convert.ToInt32(row("TotalEntries")))

                        ' Calculate percentage based on totalEntries and frequency
                        Dim percentCompleted As Double

                        ' Frequency 1 always shows 100%, regardless of entries or completed
                        ' quantity.
                        If frequency = 1 Then
                            ' If the frequency is 1, you don't need the expected inspections, just track total entries
                            percentCompleted = 100 ' Set to 100% since frequency is 1 and all parts should be inspected
                        Else
                            ' Integer division truncates. For example, 25 completed at frequency
                            ' 10 expects 2 inspections, so 3 entries give 150%, which is capped to
                            ' 100% below. A missing or zero frequency gives 0 expected
                            ' inspections.
                            Dim expectedInspections As Integer = If(frequency > 0, completedQty \ frequency, 0)

                            ' Calculate the percentage completed based on the total entries and expected inspections
                            percentCompleted = If(expectedInspections > 0, (totalEntries / expectedInspections) * 100, 0)

                            ' Handle the case where CompletedQty is 0 (set percentCompleted to 100)
                            If completedQty = 0 Then
                                ' A zero completed quantity, including one missing from the join,
                                ' overrides the ratio and shows 100%.
                                percentCompleted = 100
                            End If

                            ' Ensure the percentage completed does not exceed 100%
                            If percentCompleted > 100 Then
                                percentCompleted = 100
                            End If
                        End If

                        ' Update the "PercentCompleted" column for the current row
                        row("PercentCompleted") = percentCompleted.ToString("0.00") & "%" ' Format the value as a percentage
                    Next

                    ' Bind the DataTable to the DataGridView
                    DataGridView1.DataSource = dt
                End Using
            Catch ex As Exception
                ' The grid is only rebound on success, so after an error it keeps the previous
                ' day's rows.
                MessageBox.Show("Error: " & ex.Message)
            End Try
        End Using
    End Sub


    Private Sub btnExportCSV_Click(sender As Object, e As EventArgs) Handles btnExportCSV.Click
        If DataGridView1.Rows.Count > 0 Then
            Dim saveDialog As New SaveFileDialog()
            saveDialog.Filter = "CSV Files (*.csv)|*.csv"
            saveDialog.FileName = "ExportedData.csv"

            If saveDialog.ShowDialog() = DialogResult.OK Then
                Using writer As New StreamWriter(saveDialog.FileName)
                    ' Write header
                    For Each column As DataGridViewColumn In DataGridView1.Columns
                        writer.Write(column.HeaderText & ",")
                    Next
                    writer.WriteLine()

                    ' Write data
                    For Each row As DataGridViewRow In DataGridView1.Rows
                        ' The grid's placeholder row for new entries has no data and is skipped.
                        If Not row.IsNewRow Then
                            For Each cell As DataGridViewCell In row.Cells
                                ' Each field is followed by a comma, so every line ends with a
                                ' trailing comma. The grid values include the formatted
                                ' percentage.
                                writer.Write(cell.Value.ToString() & ",")
                            Next
                            writer.WriteLine()
                        End If
                    Next
                End Using
                MessageBox.Show("Data exported successfully!")
            End If
        Else
            MessageBox.Show("No data to export!")
        End If
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        LoadData(DateTimePicker1.Value.Date)
    End Sub

    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        ' Every date change reloads the grid; Refresh reruns the same date.
        LoadData(DateTimePicker1.Value.Date)
    End Sub

    Private Sub btnExportDateRange_Click(sender As Object, e As EventArgs) Handles btnExportDateRange.Click
        ' Show the export date range form
        Dim exportDateForm As New ExportDateForm()
        ' The range export runs when this form raises ExportData with the start and end dates,
        ' while the dialog is still open.
        AddHandler exportDateForm.ExportData, AddressOf ExportDataToCSVRange
        exportDateForm.ShowDialog() ' Use Show if you don't want it to be modal
        exportDateForm.Dispose()
    End Sub

    Private Sub ExportDataToCSVRange(startDate As DateTime, endDate As DateTime)

        ' Define the SQL query for the selected date range
        Dim query As String = "
        SELECT 
            CONVERT(DATE, res.uaaCreatedDate) AS EntryDate,
            res.uaaEmployeeID,
            res.uaaJobID,
            res.uaaJobOperationID,
            MAX(res.uaaPartID) AS PartID,
            MAX(ins.uabFrequency) AS Frequency,
            MAX(job.jmoQuantityComplete) AS CompletedQty,
            COUNT(*) AS TotalEntries
        FROM 
            [M1_PRODUCTION].[dbo].[uInspectionResults] AS res
        LEFT JOIN 
            [M1_PRODUCTION].[dbo].[uInspectionInstructions] AS ins 
            ON res.uaaPartID = ins.uabPartID 
            AND res.uaaJobOperationID = ins.uabJobOperationID
        LEFT JOIN 
            [M1_PRODUCTION].[dbo].[JobOperations] AS job 
            ON res.uaaJobID = job.jmoJobID 
            AND res.uaaJobOperationID = job.jmoJobOperationID
        WHERE 
            CONVERT(DATE, res.uaaCreatedDate) BETWEEN @StartDate AND @EndDate
        GROUP BY 
            CONVERT(DATE, res.uaaCreatedDate),
            res.uaaEmployeeID,
            res.uaaJobID,
            res.uaaJobOperationID"

        ' Create a SaveFileDialog to specify where to save the CSV file
        Dim saveDialog As New SaveFileDialog()
        saveDialog.Filter = "CSV Files (*.csv)|*.csv"
        saveDialog.FileName = "ExportedData_DateRange.csv"

        ' The file is chosen before querying, so cancelling runs no query.
        If saveDialog.ShowDialog() = DialogResult.OK Then
            Try
                ' Create a DataTable to hold the exported data
                Dim dt As New DataTable()

                ' Execute SQL query to get the data based on the selected date range
                Using connection As New SqlConnection(connectionString)
                    Using command As New SqlCommand(query, connection)
                        ' Add the parameters for the query
                        command.Parameters.AddWithValue("@StartDate", startDate)
                        command.Parameters.AddWithValue("@EndDate", endDate)

                        ' Open connection and execute the query
                        connection.Open()
                        Using reader As SqlDataReader = command.ExecuteReader()
                            dt.Load(reader)
                        End Using
                    End Using
                End Using

                ' Write the data from DataTable into the CSV file
                Using writer As New StreamWriter(saveDialog.FileName)
                    ' Write header
                    For Each column As DataColumn In dt.Columns
                        ' Only the raw query columns are exported here. The percentage is
                        ' calculated in LoadData alone, so this file has no PercentCompleted
                        ' column.
                        writer.Write(column.ColumnName & ",")
                    Next
                    writer.WriteLine()

                    ' Write data
                    For Each row As DataRow In dt.Rows
                        For Each item In row.ItemArray
                            writer.Write(item.ToString() & ",")
                        Next
                        writer.WriteLine()
                    Next
                End Using

                MessageBox.Show("Data exported successfully for the selected date range!", "Export Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception
                MessageBox.Show("Error exporting data: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

End Class
