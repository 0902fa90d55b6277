Imports System.Data.SqlClient

''' <summary>
''' A DataTable whose rows can also be reached through the table itself, as table(0)("COLUMN").
''' </summary>
Public Class DataTable
    Inherits System.Data.DataTable

    Default Public ReadOnly Property Item(ByVal index As Integer) As DataRow
        Get
            Return Rows(index)
        End Get
    End Property
End Class

Public Module DataAccess

    ''' <summary>
    ''' Runs a statement on the database that My.Settings.ConnectionString names and returns the
    ''' rows it gives, none for a statement that gives no rows.
    ''' </summary>
    Public Function GetDatatable(ByVal sql As String, ByVal ParamArray parameters() As SqlParameter) As DataTable
        Dim table As New DataTable
        Using adapter As New SqlDataAdapter(sql, My.Settings.ConnectionString)
            adapter.SelectCommand.Parameters.AddRange(parameters)
            adapter.Fill(table)
        End Using
        Return table
    End Function

End Module
