Imports System.Configuration
Imports Cylaza.Sysatro.CAS.Domain
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Core

    ' The blood bank's data, in the PostgreSQL database that the connection string "BloodBank" names.
    Public Class BloodBankBLL

        ' The hospital's pending requests, a row for each requested component; filter is appended to the WHERE clause.
        Public Function GetMiddleDataBloodRequests(ByVal requestCode As String, ByVal hoCode As String, ByVal filter As String) As DataTable
            ' One row per requested component, so a request for two components returns two rows
            ' that share a RequestCode. An empty requestCode matches every pending request through
            ' @req = '', and any other value matches only that request. filter is pasted after the
            ' last condition and before ORDER BY, so it must be empty or begin with AND.
            Return Query("SELECT R.br_code AS RequestCode, R.pt_no AS PatientID, C.bc_code AS BC_CODE, " &
                "C.bc_code || '-nbsp-' || C.bc_name AS RequstedComponents, R.bloodgroup AS BLOODGROUP, " &
                "C.bcn_defaultbloodvolume AS BCN_DEFAULTBLOODVOLUME, C.bcn_explimit AS BCN_EXPLIMIT, C.bcn_exptype AS ExType " &
                "FROM blood_request R JOIN request_component RC ON RC.br_code = R.br_code JOIN blood_component C ON C.bc_code = RC.bc_code " &
                "WHERE R.pending AND R.ho_code = @ho AND (@req = '' OR R.br_code = @req) " & filter & " ORDER BY R.br_code, C.bc_code",
                New NpgsqlParameter("ho", hoCode), New NpgsqlParameter("req", requestCode))
        End Function

        ''' <summary>
        ''' Age is in whole years from age(dob); for example, a birth date 30 years and 11 months
        ''' back gives 30. filter follows the hospital condition with nothing after it, so it may
        ''' add AND conditions or an ORDER BY.
        ''' </summary>
        Public Function getPatinetSearchInfo(ByVal filter As String, ByVal hoCode As String) As DataTable
            Return Query("SELECT P.pt_no, P.address AS ADDRESS, P.salutation AS Salutation, P.firstname AS FIRSTNAME, P.ptc_sex AS PTC_SEX, " &
                "date_part('year', age(P.dob))::int AS Age FROM patient P WHERE P.ho_code = @ho " & filter,
                New NpgsqlParameter("ho", hoCode))
        End Function

        ' The patient's bags that are marked for crossmatch and not cancelled.
        Public Function GetLoadCrossMatchMarking(ByVal patientNo As String) As DataTable
            ' The inner joins drop a marking whose bag or component row is missing, and the rows
            ' come in slno order.
            Return Query("SELECT M.slno AS SLNO, M.bag_no AS BagNo, C.bc_name AS Component, S.bloodgroup AS BloodGroup, " &
                "to_char(S.expiry, 'DD-MM-YYYY') AS Expiry FROM crossmatch_marking M JOIN bag_stock S ON S.bag_no = M.bag_no " &
                "JOIN blood_component C ON C.bc_code = S.bc_code WHERE M.pt_no = @pt AND NOT M.cancelled ORDER BY M.slno",
                New NpgsqlParameter("pt", patientNo))
        End Function

        ' "A": the bag is already marked for the patient; "F": not saved (no such bag in stock); "S": saved.
        Public Function SaveCrossMatchMarking(ByVal dto As BBCrossMatchReservationDto, ByVal mode As Char) As Char
            ' Only a marking of this bag for this patient that is not cancelled blocks saving, so
            ' a cancelled bag can be marked again, and the same bag can be marked for another
            ' patient.
            If Query("SELECT slno FROM crossmatch_marking WHERE bag_no = @bag AND pt_no = @pt AND NOT cancelled",
                    New NpgsqlParameter("bag", dto.BscBagNo), New NpgsqlParameter("pt", dto.PatientNo)).Rows.Count > 0 Then
                Return "A"c
            End If
            ' INSERT ... SELECT from bag_stock inserts a row for each stock row with this bag
            ' number and none when the bag is not in stock, so 0 affected rows gives "F".
            If Execute("INSERT INTO crossmatch_marking (br_code, bag_no, pt_no, user_code, ho_code) " &
                    "SELECT @br, bag_no, @pt, @user, @ho FROM bag_stock WHERE bag_no = @bag",
                    New NpgsqlParameter("br", dto.BrCode), New NpgsqlParameter("bag", dto.BscBagNo), New NpgsqlParameter("pt", dto.PatientNo),
                    New NpgsqlParameter("user", dto.UserCode), New NpgsqlParameter("ho", dto.MHCode)) = 0 Then
                Return "F"c
            End If
            Return "S"c
        End Function

        ''' <summary>
        ''' Cancelling sets the flag rather than deleting the row. A second cancel of the same slno
        ''' matches no row that is still live and returns False, and text that is not a number makes
        ''' CInt throw.
        ''' </summary>
        Public Function CancelMrkedCrossMatchBag(ByVal slno As String) As Boolean
            Return Execute("UPDATE crossmatch_marking SET cancelled = true WHERE slno = @slno AND NOT cancelled",
                New NpgsqlParameter("slno", CInt(slno))) > 0
        End Function

        ''' <summary>
        ''' Each call opens a new connection from the BloodBank string. Fill opens and closes it
        ''' itself, and a query with no rows gives an empty table.
        ''' </summary>
        Private Function Query(ByVal sql As String, ByVal ParamArray parameters() As NpgsqlParameter) As DataTable
            Dim dt As New DataTable
            Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("BloodBank").ConnectionString),
                    adapter As New NpgsqlDataAdapter(sql, con)
                adapter.SelectCommand.Parameters.AddRange(parameters)
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Returns the number of rows the statement affected, which callers compare with 0. The
        ''' connection must be opened here, and Using closes it even if the statement throws.
        ''' </summary>
        Private Function Execute(ByVal sql As String, ByVal ParamArray parameters() As NpgsqlParameter) As Integer
            Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("BloodBank").ConnectionString),
                    cmd As New NpgsqlCommand(sql, con)
                cmd.Parameters.AddRange(parameters)
                con.Open()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

    End Class

End Namespace
