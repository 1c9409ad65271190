Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Public Class DbCommand

    Dim Con As OdbcConnection
    Dim cmd As OdbcCommand
    Dim ConOpen As Boolean

#Region "CloudDatabase"
    ''' <summary>
    ''' Sends row 0 of dtOrder, then every row of dtOrderPos and dtStep, over one connection.
    ''' dtStepParameter is not read. No transaction wraps the inserts, so rows written before an
    ''' error stay in the cloud tables; the error is passed on to the caller.
    ''' </summary>
    Public Sub WriteFinOrdersInCloudDB(ByVal dtOrder As DataTable, ByVal dtOrderPos As DataTable, ByVal dtStep As DataTable, ByVal dtStepParameter As DataTable)
        'This method is right now only used to transfer finished orders to the cloud database
        Dim connetionString As String = "replace_with_your_Sqlconnectionstring"
        Dim strReply As String = ""
        Dim sql As String
        Dim reader As SqlDataReader
        Dim StrPlanedStart As String
        Dim StrPlanedEnd As String
        Dim StrStart As String
        Dim StrEnd As String

        Dim PlanedStartDate As Date
        Dim PlanedEndDate As Date
        Dim StartDate As Date
        Dim EndDate As Date
        Dim rowOrderPos As DataRow
        'Open the connection to the cloud database
        Using connection As New SqlConnection(connetionString)
            Try
                'Open
                connection.Open()

                ' dtOrder must hold at least one row. A DBNull date turns into an empty string,
                ' CDate throws and the transfer stops. CDate parses using the current culture.
                PlanedStartDate = CDate(dtOrder.Rows(0)("PlanedStart").ToString)
                PlanedEndDate = CDate(dtOrder.Rows(0)("PlanedEnd").ToString)
                StartDate = CDate(dtOrder.Rows(0)("Start").ToString)
                EndDate = CDate(dtOrder.Rows(0)("End").ToString)
                'Convert the datetime to a cloud database compatible version (SQL).
                StrPlanedStart = PlanedStartDate.ToString("yyyy-MM-dd HH:mm:ss")
                StrPlanedEnd = PlanedEndDate.ToString("yyyy-MM-dd HH:mm:ss")
                StrStart = StartDate.ToString("yyyy-MM-dd HH:mm:ss")
                StrEnd = EndDate.ToString("yyyy-MM-dd HH:mm:ss")
                'Build the sql statement to insert the entire order
                sql = "INSERT INTO tblFinOrder (ONo, PlanedStart, PlanedEnd, [Start], [End], CNo, State) VALUES (@ONo, @PlanedStart, @PlanedEnd, @Start, @End, @CNo, @State);"

                'Insert the order into the database, only to be executed once per order
                Dim command As SqlCommand = New SqlCommand(sql, connection)
                ' AddWithValue infers each SQL type from the .NET value, so the dates are sent as
                ' strings and converted by the server.
                command.Parameters.AddWithValue("@ONo", dtOrder.Rows(0)("ONo"))
                command.Parameters.AddWithValue("@PlanedStart", StrPlanedStart)
                command.Parameters.AddWithValue("@PlanedEnd", StrPlanedEnd)
                command.Parameters.AddWithValue("@Start", StrStart)
                command.Parameters.AddWithValue("@End", StrEnd)
                command.Parameters.AddWithValue("@CNo", dtOrder.Rows(0)("CNo"))
                command.Parameters.AddWithValue("@State", dtOrder.Rows(0)("State"))

                'Execute the sql-statement and write the string with all data from the db into a temp variable
                reader = command.ExecuteReader()

                While reader.Read
                    strReply = strReply & reader.GetString(0) & vbTab & reader.GetString(1) & vbLf
                End While
                reader.Close()

                'For the moment always new inserts will be used
                For Each rowOrderPos In dtOrderPos.Rows

                    'Build a suitable input for the cloud database (SQL)
                    PlanedStartDate = CDate(rowOrderPos("PlanedStart").ToString)
                    PlanedEndDate = CDate(rowOrderPos("PlanedEnd").ToString)
                    StartDate = CDate(rowOrderPos("Start").ToString)
                    EndDate = CDate(rowOrderPos("End").ToString)
                    'Convert the datetime to a cloud database compatible version (SQL).
                    StrPlanedStart = PlanedStartDate.ToString("yyyy-MM-dd HH:mm:ss")
                    StrPlanedEnd = PlanedEndDate.ToString("yyyy-MM-dd HH:mm:ss")
                    StrStart = StartDate.ToString("yyyy-MM-dd HH:mm:ss")
                    StrEnd = EndDate.ToString("yyyy-MM-dd HH:mm:ss")

                    'Build the sql statement
                    sql = "INSERT INTO tblFinOrderPos (ONo, OPos, PlanedStart, PlanedEnd, [Start], [End], WPNo, StepNo, MainOPos, State, ResourceID, OpNo, WONo, PNo ) VALUES (@ONo, @OPos, @PlanedStart, @PlanedEnd, @Start, @End, @WPNo, @StepNo, @MainOPos, @State, @ResourceID, @OpNo, @WONo, @PNo);"

                    'Insert into the database
                    Dim commandOrderPos As SqlCommand = New SqlCommand(sql, connection)
                    commandOrderPos.Parameters.AddWithValue("@ONo", rowOrderPos("ONo"))
                    commandOrderPos.Parameters.AddWithValue("@OPos", rowOrderPos("OPos"))
                    commandOrderPos.Parameters.AddWithValue("@PlanedStart", StrPlanedStart)
                    commandOrderPos.Parameters.AddWithValue("@PlanedEnd", StrPlanedEnd)
                    commandOrderPos.Parameters.AddWithValue("@Start", StrStart)
                    commandOrderPos.Parameters.AddWithValue("@End", StrEnd)
                    commandOrderPos.Parameters.AddWithValue("@WPNo", rowOrderPos("WPNo"))
                    commandOrderPos.Parameters.AddWithValue("@StepNo", rowOrderPos("StepNo"))
                    commandOrderPos.Parameters.AddWithValue("@MainOPos", rowOrderPos("MainOPos"))
                    commandOrderPos.Parameters.AddWithValue("@State", rowOrderPos("State"))
                    commandOrderPos.Parameters.AddWithValue("@ResourceID", rowOrderPos("ResourceID"))
                    commandOrderPos.Parameters.AddWithValue("@OpNo", rowOrderPos("OpNo"))
                    commandOrderPos.Parameters.AddWithValue("@WONo", rowOrderPos("WONo"))
                    commandOrderPos.Parameters.AddWithValue("@PNo", rowOrderPos("PNo"))

                    'Execute the sql-statement and write the string with all data from the db into a temp variable
                    reader = commandOrderPos.ExecuteReader()

                    'Not strictly required, because always a new order is inserted, but ready for the future
                    While reader.Read
                    End While
                    reader.Close()
                Next


                For Each rowStep As Data.DataRow In dtStep.Rows

                    'Build a suitable input for the cloud database (SQL)
                    PlanedStartDate = CDate(rowStep("PlanedStart").ToString)
                    PlanedEndDate = CDate(rowStep("PlanedEnd").ToString)
                    StartDate = CDate(rowStep("Start").ToString)
                    EndDate = CDate(rowStep("End").ToString)
                    'Convert the datetime to a cloud database compatible version (SQL).
                    StrPlanedStart = PlanedStartDate.ToString("yyyy-MM-dd HH:mm:ss")
                    StrPlanedEnd = PlanedEndDate.ToString("yyyy-MM-dd HH:mm:ss")
                    StrStart = StartDate.ToString("yyyy-MM-dd HH:mm:ss")
                    StrEnd = EndDate.ToString("yyyy-MM-dd HH:mm:ss")

                    'Build the sql statement
                    sql = "INSERT INTO tblFinStep (WPNo, StepNo, ONo, OPos, Description, OpNo, NextStepNo, ErrorStepNo, NewPNo,  PlanedStart, PlanedEnd, [Start], [End], OPNoType, ResourceID, TransportTime, ElectricEnergyCalc, ElectricEnergyReal, CompressedAirCalc, CompressedAirReal, FID ) VALUES (@WPNo, @StepNo, @ONo, @OPos, @Description, @OpNo, @NextStepNo, @ErrorStepNo, @NewPNo, @PlanedStart, @PlanedEnd, @Start, @End, @OPNoType, @ResourceID, @TransportTime, @ElectricEnergyCalc, @ElectricEnergyReal, @CompressedAirCalc, @CompressedAirReal, 2);"

                    'Insert into the database
                    Dim commandStep As SqlCommand = New SqlCommand(sql, connection)
                    commandStep.Parameters.AddWithValue("@WPNo", rowStep("WPNo"))
                    commandStep.Parameters.AddWithValue("@StepNo", rowStep("StepNo"))
                    commandStep.Parameters.AddWithValue("@ONo", rowStep("ONo"))
                    commandStep.Parameters.AddWithValue("@OPos", rowStep("OPos"))
                    ' ToString turns DBNull into an empty string, so Description is never sent as
                    ' NULL.
                    commandStep.Parameters.AddWithValue("@Description", rowStep("Description").ToString)
                    commandStep.Parameters.AddWithValue("@OpNo", rowStep("OpNo"))
                    commandStep.Parameters.AddWithValue("@NextStepNo", rowStep("NextStepNo"))
                    commandStep.Parameters.AddWithValue("@ErrorStepNo", rowStep("ErrorStepNo"))
                    commandStep.Parameters.AddWithValue("@NewPNo", rowStep("NewPNo"))
                    commandStep.Parameters.AddWithValue("@PlanedStart", StrPlanedStart)
                    commandStep.Parameters.AddWithValue("@PlanedEnd", StrPlanedEnd)
                    commandStep.Parameters.AddWithValue("@Start", StrStart)
                    commandStep.Parameters.AddWithValue("@End", StrEnd)
                    commandStep.Parameters.AddWithValue("@OPNoType", rowStep("OPNoType"))
                    commandStep.Parameters.AddWithValue("@ResourceID", rowStep("ResourceID"))
                    commandStep.Parameters.AddWithValue("@TransportTime", rowStep("TransportTime"))
                    commandStep.Parameters.AddWithValue("@ElectricEnergyCalc", rowStep("ElectricEnergyCalc"))
                    commandStep.Parameters.AddWithValue("@ElectricEnergyReal", rowStep("ElectricEnergyReal"))
                    commandStep.Parameters.AddWithValue("@CompressedAirCalc", rowStep("CompressedAirCalc"))
                    commandStep.Parameters.AddWithValue("@CompressedAirReal", rowStep("CompressedAirReal"))

                    'Execute the sql-statement and write the string with all data from the db into a temp variable
                    reader = commandStep.ExecuteReader()

                    'Not strictly required, because always a new order is inserted, but ready for the future
                    While reader.Read
                    End While
                    reader.Close()
                Next

            Catch ex As Exception
                Throw
            End Try
        End Using

    End Sub
#End Region

    Sub Open()
        Try
            Con = New OdbcConnection
            cmd = New OdbcCommand
            Con.ConnectionString = My.Settings.ZalleviaMESConnectionString.ToString
            cmd.Connection = Con
            Con.Open()
            ConOpen = (Con.State = ConnectionState.Open)
        Catch e As OdbcException
            ' IM002 is the ODBC state for a data source name that cannot be found, so no retry is
            ' made. Any other ODBC error gets one retry with fresh objects.
            If e.Errors(0).SQLState = "IM002" Then
                MsgBox("no valid ODBC Datasource " & e.Message)
            Else
                Try
                    ' Con and cmd already exist at this point, so Close does not hit Nothing.
                    Close()
                    Con = New OdbcConnection
                    cmd = New OdbcCommand
                    Con.ConnectionString = My.Settings.ZalleviaMESConnectionString.ToString
                    cmd.Connection = Con
                    Con.Open()
                    ConOpen = (Con.State = ConnectionState.Open)
                Catch ex As Exception
                    MsgBox("DataBase-Connection failed " & ex.Message)
                End Try
            End If
            ConOpen = False
        End Try
    End Sub

    ''' <summary>
    ''' Open must have run first; otherwise cmd and Con are Nothing.
    ''' </summary>
    Sub Close()
        cmd.Connection = Con
        Con.Close()

    End Sub

    Public Function getTables() As DataTable
        Dim tbl As DataTable
        ' Needs an open connection and lists the tables of the connected ODBC source.
        Try
            tbl = Con.GetSchema("Tables")
        Catch ex As Exception
            ' Mono's OdbcConnection has no schema collections; the catalog of the database lists the tables.
            tbl = SqlCommand("SELECT TABLE_NAME, TABLE_TYPE FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() ORDER BY TABLE_NAME")
        End Try
        Return tbl
    End Function

    Public Function getDestination() As String
        Return Con.Database.ToString
    End Function

    ''' <summary>
    ''' Runs any query and returns the result, or Nothing after logging the error, so callers must
    ''' check for Nothing. Each name of Values in the text, also one in quotes ('Name'), is sent as a ?
    ''' parameter with its value.
    ''' </summary>
    Public Function SqlCommand(ByVal SqlString As String, Optional ByVal Values As Dictionary(Of String, Object) = Nothing) As DataTable
        Dim da As OdbcDataAdapter = New OdbcDataAdapter(SqlString, Con)
        If Values IsNot Nothing AndAlso Values.Count > 0 Then
            da.SelectCommand.CommandText = Regex.Replace(SqlString, "(['""]?)(" & String.Join("|", Values.Keys.OrderByDescending(Function(Name) Name.Length).Select(Function(Name) Regex.Escape(Name))) & ")\1",
                                                         Function(m As Match) As String
                                                             da.SelectCommand.Parameters.AddWithValue(m.Groups(2).Value, Values(m.Groups(2).Value))
                                                             Return "?"
                                                         End Function)
        End If
        Dim scb As OdbcCommandBuilder = New OdbcCommandBuilder(da)
        Dim dt As DataTable = New DataTable
        Try
            dt.Clear()
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            Dim msg As clMessage = New clMessage
            msg.WriteMessage(0, "Error on SQL-Command:" & vbNewLine & SqlString & vbNewLine & ex.Message, 2)
            Return Nothing
        End Try

    End Function

    Public Function SelectTable(ByVal TableName As String) As DataTable
        'Select the tablecontent
        Dim da As OdbcDataAdapter = New OdbcDataAdapter("SELECT * FROM " & TableName, Con)
        Dim scb As OdbcCommandBuilder = New OdbcCommandBuilder(da)

        Try
            da = New OdbcDataAdapter("SELECT * FROM " & TableName, Con)
            scb = New OdbcCommandBuilder(da)
            Dim dt As DataTable = New DataTable
            dt.Clear()
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' SqlString must select the table Changes was loaded from, including its primary key, so the
    ''' command builder can generate the update, insert and delete commands. Returns False after
    ''' showing the error.
    ''' </summary>
    Public Function WriteChanges(ByVal Changes As DataTable, ByVal SqlString As String) As Boolean
        Dim da As OdbcDataAdapter = New OdbcDataAdapter(SqlString, Con)
        Dim scb As OdbcCommandBuilder = New OdbcCommandBuilder(da)

        Try
            da = New OdbcDataAdapter(SqlString, Con)
            scb = New OdbcCommandBuilder(da)
            ' Quoted names, so that columns such as E-Mail, Release or Default can be written.
            scb.QuotePrefix = "["
            scb.QuoteSuffix = "]"
            Dim dt As DataTable = New DataTable
            da.Fill(dt)

            ' Only rows whose RowState is not Unchanged are written.
            da.Update(Changes)     'persist all changes in the db
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Copies the database file, deletes it, then compacts the copy back to the original location.
    ''' No open connection to the file may exist while this runs.
    ''' </summary>
    Public Sub CompactAndEncrypt(ByVal DbLocation As String)
        Try

            Dim objDBEngine As DAO.DBEngine
            objDBEngine = CreateObject("DAO.DBEngine.120")
            'Convert the Db
            Dim NewLocation As String
            ' The working copy sits next to the file with "Save" appended, e.g. "C:\db\mes.accdb"
            ' becomes "C:\db\mes.accdbSave". It is overwritten on each run and is not removed
            ' after success.
            NewLocation = DbLocation & "Save"
            System.IO.File.Copy(DbLocation, NewLocation, True)
            ' CompactDatabase needs a destination that does not yet exist, so the original is
            ' deleted first and the copy is compacted back to the old path. If compacting fails,
            ' the original path is left empty and the data survives only in the copy.
            System.IO.File.Delete(DbLocation)
            objDBEngine.CompactDatabase(NewLocation, DbLocation, , ,)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
