' Runs a dimension update for one fiscal year from that year's verify file in the working
' directory, logging any failure instead of rethrowing it.
Imports System.IO
Imports CYBELIO.BoldCode
Imports Serilog
Imports CYBELIO.Trends.Business
Imports CYBELIO.Trends.Data.TrendsGlobals

Partial Friend Class MainMenuFrm
    Inherits System.Windows.Forms.Form

#Region "Fiscal Year Manager"

    ' Dimension update code refactored to properly wait for updates to complete

    Private Async Sub doDimUpdate(ByVal year As Integer)
        ' An Async Sub cannot be awaited, so its exceptions must be caught here.
        Try
            ' For year 2024 this gives WrkDir\2024Dim_Verify.txt.
            Dim filePath As String = Path.Combine(GlobalVars.WrkDir, String.Format("{0}Dim_Verify.txt", year))

            ' If the file is absent, nothing happens and nothing is logged.
            If File.Exists(filePath) Then
                Dim fi As New FileInfo(filePath)
                Await New BoldCode(businessLogic).DimensionUpdateASYNC(fi.FullName, year, fi.LastAccessTime.ToString(), False, False)
            End If
        Catch ex As Exception
            ' Only the exception message is logged, not the stack trace.
            logger.Here().Error(String.Format("An error occurred doing an auto dim update in DoDimUpdate in main menu form. {0}Error:{1}", vbCrLf & vbCrLf, ex.Message))
        End Try
    End Sub
#End Region

End Class
