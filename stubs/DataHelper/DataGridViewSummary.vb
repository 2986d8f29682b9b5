' Stand-in for DataHelper.DataGridViewSummary (a DataGridView with a totals row under it): the
' grid itself; the program keeps the totals row hidden (SummaryRowVisible = False), so the
' summary settings are only kept.
Namespace DataHelper.DataGridViewSummary
    Public Class DataGridViewSummary
        Inherits DataGridView

        Public Property SummaryColumns As String() = New String() {}
        Public Property SummaryRowVisible As Boolean
        Public Property SummaryRowSpace As Integer
        Public Property SummaryRowBackColor As Color = Color.Silver
        Public Property SumRowHeaderText As String = ""
        Public Property SumRowHeaderTextBold As Boolean
        Public Property DisplaySumRowHeader As Boolean
    End Class
End Namespace
