Imports System.Data
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain
    Public Class FAInterfaceBLL

        ' Runs the SQL with its values as the parameters @p0, @p1, ... and returns the rows.
        Private Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Using _con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString), _cmd As New NpgsqlCommand(sql, _con)
                For _i As Integer = 0 To values.Length - 1
                    _cmd.Parameters.AddWithValue("p" & _i, If(values(_i), DBNull.Value))
                Next
                _con.Open()
                Dim _table As New DataTable
                _table.Load(_cmd.ExecuteReader())
                Return _table
            End Using
        End Function

        Public Function GetAccountMaster(ByVal filter As String) As DataTable
            Return GetTable("SELECT nacc_code, cacc_desc FROM account_master WHERE strpos(lower(cacc_desc), lower(@p0)) > 0 ORDER BY cacc_desc", filter)
        End Function

        Public Function GetBillCounterMaster(ByVal filter As String) As DataTable
            Return GetTable("SELECT bc_code, bcc_desc, ou_code FROM bill_counter WHERE strpos(lower(bcc_desc), lower(@p0)) > 0 ORDER BY bcc_desc", filter)
        End Function

        ' pending True gives the categories with no account yet, False the marked ones, and
        ' all "ALL" every category. A keyword narrows them by description.
        Public Function GetProcedureCategoryMapping(ByVal hoCode As String, ByVal pending As Boolean, ByVal all As String, ByVal keyword As String) As DataTable
            Return GetTable("SELECT p.pc_code, p.pc_desc, p.nacc_code, a.cacc_desc, p.marked_date FROM procedure_category p LEFT JOIN account_master a ON a.nacc_code = p.nacc_code" &
                            " WHERE p.ho_code = @p0 AND (@p1 = 'ALL' OR (p.nacc_code IS NULL) = @p2) AND strpos(lower(p.pc_desc), lower(@p3)) > 0 ORDER BY p.pc_code",
                            hoCode, all, pending, If(keyword, ""))
        End Function

        ' Marks the head office's category with the account, as of today.
        Public Sub SaveProcedureCategoryMapping(ByVal hoCode As String, ByVal pcCode As String, ByVal accountCode As Integer)
            GetTable("UPDATE procedure_category SET nacc_code = @p2, marked_date = CURRENT_DATE WHERE ho_code = @p0 AND pc_code = @p1", hoCode, pcCode, accountCode)
        End Sub

    End Class
End Namespace
