Public Class ExportDateForm

    Public Event ExportData(startDate As DateTime, endDate As DateTime)

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        ' The query compares whole days, so only the date part is handed on.
        RaiseEvent ExportData(dtpStartDate.Value.Date, dtpEndDate.Value.Date)
        Me.Close()
    End Sub

End Class
