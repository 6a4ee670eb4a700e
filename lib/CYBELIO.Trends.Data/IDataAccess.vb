Imports System.Data

Namespace CYBELIO.Trends.Data
    ''' <summary>
    ''' SQL Server access for the working database. Parameters come as a flat name/value array,
    ''' e.g. {"@Pass_Name", name, "@UserId", 5}, or Nothing for none.
    ''' </summary>
    Public Interface IDataAccess
        Inherits IDisposable

        ReadOnly Property ConnectionString As String
        Function GetDataTable(sql As String, Optional sqlParameters As Object() = Nothing, Optional timeout As Integer = 30) As DataTable
        Function GetMenuDataTable(sql As String, Optional sqlParameters As Object() = Nothing, Optional timeout As Integer = 30) As DataTable
        Function ExecuteCommand(sql As String, Optional sqlParameters As Object() = Nothing, Optional timeout As Integer = 30) As Integer
        Function DBLookupValue(sql As String, Optional sqlParameters As Object() = Nothing, Optional timeout As Integer = 30) As Object
        Function ApostTest(value As String) As String
        Sub FillSystemVariablesADO()
    End Interface
End Namespace
