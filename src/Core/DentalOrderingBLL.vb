Imports Cylaza.Mediware.CAS.Domain
Imports Npgsql
Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Data access of the dental masters, on the PostgreSQL database that the "Dental"
    ''' connection string names (tables in db/schema.sql).
    ''' </summary>
    Public Class DentalOrderingBLL
        Private ReadOnly ConnectionString As String = ConfigurationManager.ConnectionStrings("Dental").ConnectionString

        ''' <summary>
        ''' The procedure master, which the procedure entry row offers.
        ''' </summary>
        Public Function GetProcedures() As DataTable
            Return Fill("SELECT pro_code AS ""ProCode"", pro_desc AS ""ProDesc"" FROM dental_procedure ORDER BY pro_desc")
        End Function

        ''' <summary>
        ''' The categories with the given status: all of them when code is "", else that one.
        ''' </summary>
        Public Function GetDentalCategories(ByVal code As String, ByVal status As String) As DataTable
            Return Fill("SELECT dc_code AS ""DcCode"", cat_desc AS ""CatDesc"", cat_alias AS ""CatAlias"", status AS ""Status"" " &
                        "FROM dental_category WHERE (@p0 = '' OR dc_code::text = @p0) AND status = @p1 ORDER BY cat_desc", code, status)
        End Function

        ''' <summary>
        ''' The procedures of a category that are not cancelled, numbered 1..n as the entry list
        ''' binds them.
        ''' </summary>
        Public Function LoadCatProcedures(ByVal code As String) As DataTable
            Return Fill("SELECT row_number() OVER (ORDER BY p.pro_desc) AS ""Slno"", row_number() OVER (ORDER BY p.pro_desc) AS ""ItemSlno"", " &
                        "p.pro_desc AS ""ProDesc"", i.pro_code AS ""ProCode"", '0' AS ""Cancelled"" " &
                        "FROM dental_category_item i JOIN dental_procedure p ON p.pro_code = i.pro_code " &
                        "WHERE i.dc_code::text = @p0 AND i.cancelled <> 'C' ORDER BY p.pro_desc", code)
        End Function

        ''' <summary>
        ''' The categories that carry the description, other than the category code ("" leaves
        ''' none out).
        ''' </summary>
        Public Function LoadCatProceduresByDesc(ByVal description As String, ByVal code As String) As DataTable
            Return Fill("SELECT dc_code AS ""DcCode"" FROM dental_category WHERE cat_desc = @p0 AND dc_code::text <> @p1", description, code)
        End Function

        ''' <summary>
        ''' Saves a category and its procedures in one transaction. Mode "" creates a new category;
        ''' mode "E" updates category DcCode. Items sent with CancelVal "C" are cancelled, the
        ''' others are added or made active again.
        ''' </summary>
        Public Function InsertDentalCategoryList(ByVal category As DentalCategoryDto, ByVal items As List(Of DentalCategoryItem), ByVal mode As String) As Boolean
            Using con As New NpgsqlConnection(ConnectionString)
                con.Open()
                Using tran As NpgsqlTransaction = con.BeginTransaction()
                    Dim code As String = category.DcCode
                    If mode = "E" Then
                        Command(con, "UPDATE dental_category SET cat_desc = @p0, cat_alias = @p1, status = @p2, user_code = @p3 WHERE dc_code::text = @p4",
                                category.CatDesc, category.CatAlias, category.Status, category.User, code).ExecuteNonQuery()
                    Else
                        code = Command(con, "INSERT INTO dental_category (cat_desc, cat_alias, status, user_code) VALUES (@p0, @p1, @p2, @p3) RETURNING dc_code::text",
                                       category.CatDesc, category.CatAlias, category.Status, category.User).ExecuteScalar().ToString()
                    End If
                    For Each item As DentalCategoryItem In items
                        If item.CancelVal = "C" Then
                            Command(con, "UPDATE dental_category_item SET cancelled = 'C' WHERE dc_code::text = @p0 AND pro_code = @p1", code, item.ProCode).ExecuteNonQuery()
                        Else
                            Command(con, "INSERT INTO dental_category_item (dc_code, pro_code) VALUES (@p0::int, @p1) " &
                                    "ON CONFLICT (dc_code, pro_code) DO UPDATE SET cancelled = '0'", code, item.ProCode).ExecuteNonQuery()
                        End If
                    Next
                    tran.Commit()
                End Using
            End Using
            Return True
        End Function

        Private Function Fill(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            Using con As New NpgsqlConnection(ConnectionString)
                Using da As New NpgsqlDataAdapter(Command(con, sql, values))
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' A command whose parameters @p0, @p1, ... take the values in order.
        ''' </summary>
        Private Function Command(ByVal con As NpgsqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            Return cmd
        End Function
    End Class
End Namespace
