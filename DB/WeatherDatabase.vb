' Keeps weather-station archive records in one ODBC table and derives extra quantities for each
' record before it is stored. Everything is shared: one connection, one command, one reader, the
' current record DataRecord and the previous record Old_datarecord, so only one query can be open
' at a time. The first two characters of I_drv choose the SQL dialect: "My" adds USE statements
' and an InnoDB suffix, and "Po" switches the session encoding to UTF-8. Calcul_standards adds
' running daily, monthly and yearly totals onto Old_datarecord, so Old_datarecord must first be
' filled by Last_DB_DATA or by FinCharge. scharge_DB then inserts DataRecord, and FinCharge moves
' it into Old_datarecord and closes the connection.
Imports System.Data.Odbc
''' <summary>
''' Every member is Shared, so all callers work on the same record, connection and reader. Each
''' query method replaces cmd and Reader, so a reader left open by one method would block the next
''' query on the same connection.
''' </summary>
Public Class Db
    ''' <summary>
    ''' Previous record. Calcul_standards adds the current record's rain, windrun, ET, UV and
    ''' degree-days onto its totals and compares its recdateTZ digits to detect a new day, month or
    ''' year.
    ''' </summary>
    Public Shared Old_datarecord As _DATARECORD
    Public Shared DataRecord As _DATARECORD
    ''' <summary>
    ''' The single connection. Connexion_DB replaces this object with a new one; TraitConnect
    ''' reopens the existing one with its current connection string.
    ''' </summary>
    Public Shared _connection As New OdbcConnection
    Public Shared Station As String
    Public Shared cmd As OdbcCommand
    ''' <summary>
    ''' Shared reader. Every query method assigns it and is expected to close it before returning.
    ''' </summary>
    Public Shared Reader As OdbcDataReader
    ''' <summary>
    ''' Table name concatenated as-is into every statement; the companion table is named "MiniMaxi"
    ''' followed by this value.
    ''' </summary>
    Public Shared I_table As String
    Public Shared I_pw As String
    ''' <summary>
    ''' Only the first two characters are tested ("My" or "Po"). Substring(0, 2) throws if the value
    ''' is shorter than two characters, even in DSN mode.
    ''' </summary>
    Public Shared I_drv As String
    Public Shared I_port As String
    Public Shared I_host As String
    Public Shared I_user As String
    Public Shared I_db As String
    Public Shared I_fichier As String
    ''' <summary>
    ''' Used only when I_type_acces is True.
    ''' </summary>
    Public Shared Dsn As String
    Public Shared I_RepIni As String
    ''' <summary>
    ''' Set by TestTS1 from max(tstamp). Left unchanged when the table is empty, because converting
    ''' the NULL maximum throws inside the Try.
    ''' </summary>
    Public Shared TstampInit As ULong
    ''' <summary>
    ''' Reference timestamp, in seconds, for the windows in LastHourdata (3600), Pluie24H (86400),
    ''' Baro3H (10800) and LastOutdoorTemp.
    ''' </summary>
    Public Shared DataRecordLive As ULong
    ''' <summary>
    ''' Row count of the last hour, 12 when the count is zero. It scales a missing rain rate and
    ''' divides wind speed into windrun, and Calcul_standards caps it at 255.
    ''' </summary>
    Public Shared nbRecPerHour As Integer
    Public Shared LastHourRain As Single
    ''' <summary>
    ''' Added to or taken from pressures by Prel and Barom, scaled by 0.120482 per unit.
    ''' </summary>
    Public Shared Altitude As Single
    ''' <summary>
    ''' Thresholds for the degree-day computation in Calcul_standards: heating below TriggerHeat,
    ''' cooling above TriggerCool.
    ''' </summary>
    Public Shared TriggerCool As Single
    Public Shared TriggerHeat As Single
    ''' <summary>
    ''' scharge_DB skips any record whose packedTime is not greater than this value.
    ''' </summary>
    Public Shared LastDBTstamp As ULong
    Public Shared LastDBRecdate As String
    ''' <summary>
    ''' When True, Calcul_standards leaves rain_total as delivered instead of setting it to
    ''' Old_datarecord.rain_total plus the current rain.
    ''' </summary>
    Public Shared PluieTot As Boolean
    ''' <summary>
    ''' True selects the DSN connection string; False builds a driver string from host, port,
    ''' database and user.
    ''' </summary>
    Public Shared I_type_acces As Boolean
    Public Shared Reprise As Boolean
    Public Shared Lecture_en_cours As Boolean
    ''' <summary>
    ''' Not read or written by the code shown here.
    ''' </summary>
    Public Shared recup_db As Boolean
    Public Shared HS As Boolean
    Public Shared I_Out As Boolean
    Public Shared RecdateTZInit As ULong
    Public Shared NoADSL As Boolean
    Public Shared Event RestartLoading()
    ''' <summary>
    ''' Same layout as the Win32 MSG record, so it can be passed by reference to PeekMessage,
    ''' TranslateMessage and DispatchMessage; every field is a 32-bit Integer.
    ''' </summary>
    Private Structure NativeMessage
        Public hWnd As Integer
        Public MESSAGE As Integer
        Public wParam As Integer
        Public lParam As Integer
        Public time As Integer
        Public pt As POINTAPI
    End Structure
    Private Shared msg_ As NativeMessage
    Private Structure POINTAPI
        Public X As Integer
        Public Y As Integer
    End Structure
    ''' <summary>
    ''' ANSI entry point. The remove flag in the last argument takes each message off the queue, so
    ''' the MyDoEvents loop moves forward.
    ''' </summary>
    Private Declare Function PeekMessage Lib "user32" Alias "PeekMessageA" (ByRef lpMsg As NativeMessage, ByVal hWnd As Integer, ByVal wMsgFilterMin As Integer, ByVal wMsgFilterMax As Integer, ByVal wRemoveMsg As Integer) As Integer
    Private Declare Function TranslateMessage Lib "user32" (ByRef lpMsg As NativeMessage) As Integer
    Private Declare Function DispatchMessage Lib "user32" Alias "DispatchMessageA" (ByRef lpMsg As NativeMessage) As Integer
    Private Const PM_REMOVE = 1
    ''' <summary>
    ''' One archive record plus every value derived from it. Being a structure, assigning it copies
    ''' the scalar fields, but the array fields still refer to the same arrays, and those arrays are
    ''' Nothing until assigned.
    ''' </summary>
    Public Structure _DATARECORD
        Public dataType As Byte
        Public archiveInterval As Byte
        Public iconFlags As Byte
        Public moreFlags As Byte
        Public todaysWeather As UShort
        ''' <summary>
        ''' Written as the tstamp primary key. Treated as seconds: windows subtract 3600 and 10800
        ''' from it.
        ''' </summary>
        Public packedTime As ULong
        Public recdate As ULong
        ''' <summary>
        ''' Read as a decimal digit string: characters 0-3 are the year, 4-5 the month, 6-7 the day,
        ''' and calc_rad keeps the first eight digits and appends "0000" for midnight.
        ''' </summary>
        Public recdateTZ As ULong
        Public outsideTemp As Single
        Public hiOutsideTemp As Single
        Public lowOutsideTemp As Single
        Public insideTemp As Single
        Public barometer As Single
        Public outsideHum As Short
        Public insideHum As Short
        ''' <summary>
        ''' Rain for this record alone. It feeds instantrain and every rain accumulator.
        ''' </summary>
        Public rain As Single
        ''' <summary>
        ''' When zero on a record whose vp2 flag is False, Calcul_standards replaces it with rain ×
        ''' nbRecPerHour.
        ''' </summary>
        Public hiRainRate As Single
        Public windSpeed As Single
        Public hiWindSpeed As Single
        Public windDirection As Single
        Public hiWindDirection As Byte
        Public numWindSamples As Short
        Public solarRadTotal As Short
        Public solarRad As Short
        Public hisolarRad As Short
        Public UV As Single
        Public hiUV As Single
        Public hiTHSW As Single
        Public lowTHSW As Single
        Public hiTHW As Single
        Public lowTHW As Single
        Public leafTemp() As Byte
        Public extraRad As Short
        Public newSensors() As Short
        Public forecast As Byte
        Public ET As Single
        Public soilTemp() As Byte
        Public soilMoisture() As Byte
        Public leafWetness() As Byte
        Public extraTemp() As Byte
        Public extraHum() As Byte
        Public ch1temperature As Single
        Public ch1humidity As Single
        Public ch2temperature As Single
        Public ch2humidity As Single
        Public ch3temperature As Single
        Public ch3humidity As Single
        Public soil1temperature As Single
        Public soil1moisture As Single
        Public leaf1Wetness As Single
        Public soil2temperature As Single
        Public soil2moisture As Single
        Public leaf2Wetness As Single
        Public soil3temperature As Single
        Public soil3moisture As Single
        Public leaf3Wetness As Single
        Public soil4temperature As Single
        Public soil4moisture As Single
        ''' <summary>
        ''' Dew point, written to the dewpoint column.
        ''' </summary>
        Public prose As Single
        Public vaporpressure As Double
        Public airdensity As Double
        Public virtualtemperature As Double
        Public cloudbase As Single
        Public windchill As Single
        Public outheatindex As Single
        Public inheatindex As Single
        Public pressaltitude As Single
        Public insidedewpoint As Single
        Public sealevelpressure As Single
        Public barometer3h As Single
        Public moonphase As Single
        Public degdaysheating As Single
        Public degdaysheatingdaily As Single
        Public degdayscooling As Single
        Public degdayscoolingdaily As Single
        Public degdaysheatingmonthly As Single
        Public degdayscoolingmonthly As Single
        Public degdaysheatingyearly As Single
        Public degdayscoolingyearly As Double
        Public windrun As Single
        Public windrundaily As Single
        Public windrunmonthly As Single
        Public windrunyearly As Single
        Public frostpoint As Single
        Public daily_ET As Single
        Public daily_UV As Single
        Public daily_solarrad As Single
        Public rain_total As Single
        Public rain_monthly As Single
        Public rain_yearly As Single
        Public rain_1hour As Single
        Public rain_daily As Single
        Public last24hrrain As Single
        ''' <summary>
        ''' False lets Calcul_standards estimate hiRainRate from rain when the record supplies none.
        ''' </summary>
        Public vp2 As Boolean
        Public amj As String
    End Structure
    ''' <summary>
    ''' Newest stored Tstamp and recdatetz, as returned by GetRecTs; both are zero when the table is
    ''' empty.
    ''' </summary>
    Public Structure _RecTs
        Public Recdatetz As ULong
        Public Tstamp As ULong

    End Structure
    ''' <summary>
    ''' Latest tstamp of the MiniMaxi table, set by Check_minimaxi.
    ''' </summary>
    Public Shared TS_minimaxi As ULong
    Public Shared Recup_jour As Boolean
    Public Shared I_heat As Short
    Public Shared I_cool As Short
    ''' <summary>
    ''' Set when the connection fails after an earlier success. scharge_DB and TestTS1 stop while it
    ''' is set, and Connexion_DB clears it at the start of each attempt.
    ''' </summary>
    Public Shared retry As Boolean
    Public Shared recup As Integer
    ''' <summary>
    ''' running and hasrun choose how Connexion_DB reacts to a failed open. hasrun turns True after
    ''' the first successful open and is never reset here.
    ''' </summary>
    Public Shared running As Boolean
    Public Shared hasrun As Boolean
    Public Shared METEO_REPERT As String
    Public Shared METEO_LOG As String
    Public Shared interval As TimeSpan
    Private Shared TimeZone1 As Short
    ''' <summary>
    ''' Indexed by (year, 0) for the summer-time start and (year, 1) for its end, both in seconds.
    ''' CalcHeureEte must fill a year's row before HeureEte reads it.
    ''' </summary>
    Private Shared annees(,) As Long
    ''' <summary>
    ''' Empties the thread's message queue, dispatching each pending message so that windows keep
    ''' repainting while long work runs on the same thread.
    ''' </summary>
    Private Shared Sub MyDoEvents()
        Dim lpMsg As Db.NativeMessage
        ' A zero window handle and a 0..0 filter take every message for any window of the calling
        ' thread. The loop ends as soon as the queue is empty.
        Do While (PeekMessage(lpMsg, Nothing, 0, 0, PM_REMOVE) <> 0)
            TranslateMessage(lpMsg)
            DispatchMessage(lpMsg)
        Loop
    End Sub
    ''' <summary>
    ''' Rounds, converts with the current culture, and turns a decimal comma into a dot so the text
    ''' fits SQL. Example: 12.345 gives "12,3" under a comma culture and becomes "12.3". Math.Round
    ''' rounds halves to even, so 0.25 gives 0.2.
    ''' </summary>
    Public Shared Function FormatOneDecimal(ByVal Valeur_A_Valider As Double) As String
        Return (Replace(Math.Round(Valeur_A_Valider, 1), ",", "."))
    End Function
    Public Shared Function FormatFourDecimals(ByVal Valeur_A_Valider As Double) As String
        Return (Replace(Math.Round(Valeur_A_Valider, 4), ",", "."))
    End Function
    Public Shared Function FormatTwoDecimals(ByVal Valeur_A_Valider As Double) As String
        Return (Replace(Math.Round(Valeur_A_Valider, 2), ",", "."))
    End Function
    ''' <summary>
    ''' nbDec must lie between 0 and 15, or Math.Round throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function FormatDecimals(ByVal Valeur_A_Valider As Double, ByVal nbDec As Integer) As String
        Return (Replace(Math.Round(Valeur_A_Valider, nbDec), ",", "."))
    End Function
    ''' <summary>
    ''' Reverse of the formatters: each dot becomes a comma, for display in a comma-decimal culture.
    ''' </summary>
    Public Shared Function ToFrenchDecimal(ByVal Valeur_A_Valider As String) As String
        Return Replace(Valeur_A_Valider, ".", ",")
    End Function
    ''' <summary>
    ''' The password as VP2SQL.DB keeps it: protected for the current user (DPAPI), in base 64.
    ''' </summary>
    Public Shared Function Protege(ByVal pw As String) As String
        ' A Nothing password is treated as empty. The UTF-8 bytes are protected without extra
        ' entropy under the current user scope, so only the same Windows user can unprotect the
        ' result.
        Return Convert.ToBase64String(ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(If(pw, "")), Nothing, DataProtectionScope.CurrentUser))
    End Function
    ''' <summary>
    ''' Reads back what Protege wrote; a line an earlier version wrote in clear is taken as it stands.
    ''' </summary>
    Public Shared Function Deprotege(ByVal ligne As String) As String
        Try
            ' Invalid base 64, data protected by someone else and a Nothing line all throw here. A
            ' clear password that happens to be valid base 64 but was never protected also falls
            ' through to the catch.
            Return System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(ligne), Nothing, DataProtectionScope.CurrentUser))
        Catch ex As Exception
            Return ligne
        End Try
    End Function
    ''' <summary>
    ''' Inserts DataRecord as one row. Returns False only while retry is set or the connection is
    ''' closed. Skipped records and failed inserts still return True, and failures are only logged.
    ''' </summary>
    Public Shared Function scharge_DB() As Boolean
        Dim DbloRequete As String
        Dim msg As System.Text.StringBuilder

        If retry Then : Return False : End If

        If _connection.State = ConnectionState.Closed Then : Return False : End If
        ' Duplicate guard. With LastDBTstamp 1000, a record stamped 1000 is skipped and one
        ' stamped 1300 is inserted.
        If DataRecord.packedTime <= LastDBTstamp Then
            Return True
        End If
            ' A NaN outside temperature or a negative humidity marks a record the station could
            ' not measure; it is dropped silently with True.
            If Single.IsNaN(DataRecord.outsideTemp) Then : Return True : End If
            If DataRecord.outsideHum < 0 Then : Return True : End If
            Try
                ' Values are inlined in the same order as the column list, so a column added to
                ' one list must be added to the other at the same position. dewpoint receives
                ' prose, instantrain receives rain and rainrate receives hiRainRate; leaf4Wetness
                ' is left NULL.
                DbloRequete = "INSERT INTO " & I_table & " (Tstamp,recdateUTC,recdateTZ,winddir,windspeed,windgust,indoorhumidity,outdoorhumidity,indoortemperature,outdoortemperature,hioutdoortemperature,lowoutdoortemperature,barometricpressure,evapotranspiration,uvindex,solarradiation,windchill,indoorheatindex,outdoorheatindex,dewpoint,sealevelpressure,barometer3h,pressurealtitude,cloudbase,airdensity,virtualtemperature,vaporpressure,moonphase,windrun,frostpoint,instantrain,rain_total,rain_monthly,rain_yearly,rain_hourly,rain_daily,last24hrrain,rainrate,hiUV,hisolarrad,daily_ET,daily_UV,daily_solarrad,hiTHSW,lowTHSW,hiTHW,lowTHW,ch1temperature,ch1humidity,ch2temperature,ch2humidity,ch3temperature,ch3humidity,windrundaily,windrunmonthly,windrunyearly,degdaysheating,degdaysheatingdaily,degdayscooling,degdayscoolingdaily,degdaysheatingmonthly,degdayscoolingmonthly,degdaysheatingyearly,degdayscoolingyearly,soil1temperature,soil1moisture,leaf1Wetness,soil2temperature,soil2moisture,leaf2Wetness,soil3temperature,soil3moisture,leaf3Wetness,soil4temperature,soil4moisture)" & "VALUES (" & DataRecord.packedTime & "," & DataRecord.recdate & "," & DataRecord.recdateTZ & "," & FormatOneDecimal(DataRecord.windDirection) & "," & FormatOneDecimal(DataRecord.windSpeed) & "," & FormatOneDecimal(DataRecord.hiWindSpeed) & "," & FormatOneDecimal(DataRecord.insideHum) & "," & FormatOneDecimal(DataRecord.outsideHum) & "," & FormatOneDecimal(DataRecord.insideTemp) & "," & FormatOneDecimal(DataRecord.outsideTemp) & "," & FormatOneDecimal(DataRecord.hiOutsideTemp) & "," & FormatOneDecimal(DataRecord.lowOutsideTemp) & "," & FormatOneDecimal(DataRecord.barometer) & "," & FormatDecimals(DataRecord.ET, 3) & "," & FormatOneDecimal(DataRecord.UV) & "," & FormatOneDecimal(DataRecord.solarRad) & "," & FormatOneDecimal(DataRecord.windchill) & "," & FormatOneDecimal(DataRecord.inheatindex) & "," & FormatOneDecimal(DataRecord.outheatindex) & "," & FormatOneDecimal(DataRecord.prose) & "," & FormatOneDecimal(DataRecord.sealevelpressure) & "," & FormatOneDecimal(DataRecord.barometer3h) & "," & FormatOneDecimal(DataRecord.pressaltitude) & "," & FormatOneDecimal(DataRecord.cloudbase) & "," & FormatFourDecimals(DataRecord.airdensity) & "," & FormatOneDecimal(DataRecord.virtualtemperature) & "," & FormatOneDecimal(DataRecord.vaporpressure) & "," & FormatTwoDecimals(DataRecord.moonphase) & "," & FormatTwoDecimals(DataRecord.windrun) & "," & FormatOneDecimal(DataRecord.frostpoint) & "," & FormatOneDecimal(DataRecord.rain) & "," & FormatOneDecimal(DataRecord.rain_total) & "," & FormatOneDecimal(DataRecord.rain_monthly) & "," & FormatOneDecimal(DataRecord.rain_yearly) & "," & FormatOneDecimal(DataRecord.rain_1hour) & "," & FormatOneDecimal(DataRecord.rain_daily) & "," & FormatOneDecimal(DataRecord.last24hrrain) & "," & FormatOneDecimal(DataRecord.hiRainRate) & "," & FormatOneDecimal(DataRecord.hiUV) & "," & FormatOneDecimal(DataRecord.hisolarRad) & "," & FormatFourDecimals(DataRecord.daily_ET) & "," & FormatOneDecimal(DataRecord.daily_UV) & "," & FormatOneDecimal(DataRecord.daily_solarrad) & "," & FormatOneDecimal(DataRecord.hiTHSW) & "," & FormatOneDecimal(DataRecord.lowTHSW) & "," & FormatOneDecimal(DataRecord.hiTHW) & "," & FormatOneDecimal(DataRecord.lowTHW) & "," & FormatOneDecimal(DataRecord.ch1temperature) & "," & FormatOneDecimal(DataRecord.ch1humidity) & "," & FormatOneDecimal(DataRecord.ch2temperature) & "," & FormatOneDecimal(DataRecord.ch2humidity) & "," & FormatOneDecimal(DataRecord.ch3temperature) & "," & FormatOneDecimal(DataRecord.ch3humidity) & "," & FormatOneDecimal(DataRecord.windrundaily) & "," & FormatOneDecimal(DataRecord.windrunmonthly) & "," & FormatOneDecimal(DataRecord.windrunyearly) & "," & FormatFourDecimals(DataRecord.degdaysheating) & "," & FormatTwoDecimals(DataRecord.degdaysheatingdaily) & "," & FormatFourDecimals(DataRecord.degdayscooling) & "," & FormatTwoDecimals(DataRecord.degdayscoolingdaily) & "," & FormatOneDecimal(DataRecord.degdaysheatingmonthly) & "," & FormatOneDecimal(DataRecord.degdayscoolingmonthly) & "," & FormatOneDecimal(DataRecord.degdaysheatingyearly) & "," & FormatOneDecimal(DataRecord.degdayscoolingyearly) & "," & FormatOneDecimal(DataRecord.soil1temperature) & "," & FormatOneDecimal(DataRecord.soil1moisture) & "," & FormatOneDecimal(DataRecord.leaf1Wetness) & "," & FormatOneDecimal(DataRecord.soil2temperature) & "," & FormatOneDecimal(DataRecord.soil2moisture) & "," & FormatOneDecimal(DataRecord.leaf2Wetness) & "," & FormatOneDecimal(DataRecord.soil3temperature) & "," & FormatOneDecimal(DataRecord.soil3moisture) & "," & FormatOneDecimal(DataRecord.leaf3Wetness) & "," & FormatOneDecimal(DataRecord.soil4temperature) & "," & FormatOneDecimal(DataRecord.soil4moisture) & ")"
                cmd = New OdbcCommand(DbloRequete, _connection)
                cmd.ExecuteNonQuery()
            Catch sqlex As System.Data.SqlClient.SqlException
                msg = New System.Text.StringBuilder
                For n As Integer = 0 To sqlex.Errors.Count - 1
                    msg.Append("Index #" & n.ToString() & ControlChars.CrLf & "Message: " _
                     & sqlex.Errors(n).Message & ControlChars.CrLf _
                    & "LineNumber: " & sqlex.Errors(n).LineNumber & ControlChars.CrLf _
                    & "Source: " & sqlex.Errors(n).Source & ControlChars.CrLf _
                    & "Procedure: " & sqlex.Errors(n).Procedure & ControlChars.CrLf)
                Next
                Log("Erreur SQL : " & I_table & msg.ToString())

            Catch ex As System.Exception
                ' Logs the packed time, recdateTZ, the full statement and the exception, so a
                ' rejected value can be found in the text.
                Log("Erreur à l'insertion " & DataRecord.packedTime & " " & DataRecord.recdateTZ.ToString & "  err" & vbCr & DbloRequete & vbCr & ex.ToString)
            End Try
        Return True

    End Function
    ''' <summary>
    ''' Order matters: DataRecord is copied into Old_datarecord before it is reset to its default,
    ''' so the next Calcul_standards adds onto this record's totals. The connection is then closed,
    ''' and the result is always True.
    ''' </summary>
    Public Shared Function FinCharge() As Boolean
        Old_datarecord = DataRecord
        DataRecord = Nothing
        DéConnexion_DB()
        GC.Collect()
        Return True
    End Function
    ''' <summary>
    ''' Charge_MinMax runs only after Get_MinMax returns True; either False is passed straight back.
    ''' </summary>
    Public Shared Function Traite_MinMax() As Boolean

        If Not MinMax.Get_MinMax() Then : Return False : End If
        If Not MinMax.Charge_MinMax() Then : Return False : End If
        Return True
    End Function
    ''' <summary>
    ''' Closes only a connection that is not already closed. No path returns True; the callers in
    ''' this class ignore the result.
    ''' </summary>
    Public Shared Function DéConnexion_DB() As Boolean

        Try
            If _connection.State <> ConnectionState.Closed Then : _connection.Close() : End If
            GC.Collect()
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Opens a new connection from the I_ fields. On failure it either retries once and warns
    ''' (first start-up), asks the user (running but never connected), or sets retry (after an
    ''' earlier success).
    ''' </summary>
    Public Shared Function Connexion_DB() As Boolean
        Dim DbloRequete As String
        Dim Err As System.Exception = Nothing
        ' Cleared first, so an earlier lost-connection state does not block callers once a
        ' connection opens again.
        retry = False

        ' Already open
        Try
            ' An already open connection is kept and nothing is rebuilt. An exception from reading
            ' State is only recorded.
            If _connection.State = ConnectionState.Open Then
                Return True
            End If
        Catch ex As Exception
            Err = ex
        End Try
        ' A new object replaces the previous one, so the strings below always come from the
        ' current I_ fields.
        _connection = New OdbcConnection
        If I_type_acces Then
            ' DSN mode uses only Dsn, the user and the password; host, port and database come from
            ' the DSN itself.
            _connection.ConnectionString = "DSN=" & Dsn & ";UID=" & I_user & ";PWD=" & I_pw & ";"
        ElseIf I_drv.Substring(0, 2) = "My" Then
            ' For a "My" driver an empty password leaves the PWD key out entirely; other drivers
            ' always receive PWD, even when it is empty.
            If I_pw = "" Then
                _connection.ConnectionString = "Driver={" & I_drv & "}; Server=" & I_host & ";Port=" & I_port & ";Database=" & I_db & ";Uid=" & I_user & ";option=3;"
            Else
                _connection.ConnectionString = "Driver={" & I_drv & "}; Server=" & I_host & ";Port=" & I_port & ";Database=" & I_db & ";Uid=" & I_user & ";PWD=" & I_pw & ";option=3;"
            End If
        Else
            _connection.ConnectionString = "DRIVER={" & I_drv & "};SERVER=" & I_host & ";Port=" & I_port & ";DATABASE=" & I_db & ";UID=" & I_user & ";PWD=" & I_pw & ";option=3;"
        End If

        Try
            _connection.Open()
            ' I_drv must have at least two characters even in DSN mode, or Substring throws.
            ' A "Po" prefix selects PostgreSQL, whose session encoding is forced to UTF-8.
            If I_drv.Substring(0, 2) = "Po" Then
                DbloRequete = "SET client_encoding TO 'UTF8';"
                cmd = New OdbcCommand(DbloRequete, _connection)
                cmd.ExecuteNonQuery()
            End If

            ' Marks that a connection has succeeded once; later failures take the retry branch
            ' below instead of asking the user.
            hasrun = True
            Return True
        Catch ex As Exception
            Err = ex
            ' The first start-up failure retries the same connection once, then logs and replaces
            ' _connection with a new, closed one.
            If Not running And Not hasrun Then
                Try
                    _connection.Open()
                    If I_drv.Substring(0, 2) = "Po" Then
                        DbloRequete = "SET client_encoding TO 'UTF8';"
                        cmd = New OdbcCommand(DbloRequete, _connection)
                        cmd.ExecuteNonQuery()
                    End If

                    If _connection.State = ConnectionState.Open Then : Return True : End If
                Catch ex2 As Exception
                    Err = ex2
                End Try
                ' The logged copy drops the PWD key; the builder matches key names without regard
                ' to case.
                Dim loggedConnection As New OdbcConnectionStringBuilder(_connection.ConnectionString)
                loggedConnection.Remove("PWD")
                Log(Now.ToString & "Connection KO, paramètres invalides" & vbCr & loggedConnection.ConnectionString & vbCr & Err.ToString)
                MsgBox("Connection KO, paramètres invalides" & vbCr & _connection.ConnectionString & vbCr & Err.ToString, MsgBoxStyle.Information, "OK")
                _connection = New OdbcConnection
            ElseIf Not hasrun Then
                ' Running but never connected: the user is asked to fix access, and either answer
                ' leaves running False and returns False.
                Dim result As MsgBoxResult = MsgBox("Il n'y a pas d'accès à la base de données au démarrage." & vbCr & " Veuillez corriger le problème", MsgBoxStyle.RetryCancel, "OK")
                If result = False Then running = False
                running = False

                Return False
            Else


                ' After an earlier success, a failure sets retry so scharge_DB and TestTS1 stop
                ' until a later Connexion_DB clears it.
                retry = True
                If _connection.State = ConnectionState.Closed Then
                    Return False
                End If
            End If
        End Try
            Return False
    End Function
    ''' <summary>
    ''' Reopens the existing connection object with its current string instead of building a new
    ''' one. Returns True when it is open or opens, and False on any error.
    ''' </summary>
    Public Shared Function TraitConnect() As Boolean


        Dim DbloRequete As String = ""
        Try


            If _connection.State = ConnectionState.Open Then
                ' retry is cleared only on this already-open path; a successful reopen below
                ' leaves it as it was.
                retry = False
                Return True
            End If
            _connection.Open()
            If I_drv.Substring(0, 2) = "Po" Then
                DbloRequete = "SET client_encoding TO 'UTF8';"
                cmd = New OdbcCommand(DbloRequete, _connection)
                cmd.ExecuteNonQuery()
            End If

            Return True
        Catch ex As Exception
            ' Whether or not running is set the result is False; only when running is False is
            ' retry also cleared.
            If Not running Then
                retry = False
                Return False
            End If
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Returns the MinMax result unchanged.
    ''' </summary>
    Public Shared Function recup_minmax() As Boolean
        If MinMax.recup_minmax() Then : Return True
        Else : Return False
        End If

    End Function
    ''' <summary>
    ''' Turns each UTF-8 byte into one character. ASCII text comes back unchanged, while a two-byte
    ''' character such as "é" becomes two characters picked by Chr from the current code page. An
    ''' empty string has no bytes, UBound gives -1, the loop does not run and Nothing is returned.
    ''' </summary>
    Public Shared Function Encode(ByVal strString As String) As String
        Dim iCounter As Integer
        Dim strAns As String = Nothing
        Dim b() As Byte = System.Text.Encoding.UTF8.GetBytes(strString)
        For iCounter = 0 To UBound(b)
            strAns &= Chr(b(iCounter))
        Next
        Return strAns
    End Function
    ''' <summary>
    ''' Returns True at once when I_table is already listed in the schema. Otherwise, after the user
    ''' agrees, it drops and recreates the data table and then creates the MiniMaxi table.
    ''' </summary>
    Public Shared Function NouvelleTable() As Boolean

        Dim result As MsgBoxResult
        Dim dbloRequete As String
        Dim dropRequete As String
        Dim loRequetes As String
        Dim dropMiniMaxi As String

        If _connection.State = ConnectionState.Closed Then
            ' Tries once to connect; if the connection is still closed, retry is set and False is
            ' returned without touching the schema.
            Connexion_DB()
        End If
        If _connection.State = ConnectionState.Closed Then
            retry = True
            Return False
        End If

        ' The ODBC placeholder is positional, so the name given to the parameter below plays no
        ' part; a Nothing database name is sent as "".
        dbloRequete = "SELECT TABLE_NAME FROM information_schema.TABLES WHERE  TABLE_SCHEMA=?"
        cmd = New OdbcCommand(dbloRequete, _connection)
        cmd.Parameters.AddWithValue("@schema", If(I_db, ""))
        Reader = cmd.ExecuteReader
        Try
            While Reader.Read

                ' Exact, case-sensitive comparison with the stored name; a table listed with
                ' different case is treated as absent and sent to creation.
                If I_table = Reader("table_name").ToString Then

                    Reader.Close()
                    Return True
                End If
            End While
            Reader.Close()

        Catch ex As Exception
        End Try

        result = MsgBox("Vous êtes sur le point de créer la table qui servira de coeur à votre application" & vbCr & "Le programme va aussi créer le fichier xxxxx.INI" & vbCr & vbCr & "Voulez-vous continuer ?", MsgBoxStyle.YesNo, "Création de la table")

        If result = MsgBoxResult.No Then
            Return False
        End If
        ' "My" drivers select the database explicitly before any DROP or CREATE.
        If I_drv.Substring(0, 2) = "My" Then
            loRequetes = " USE " & I_db
            cmd = New OdbcCommand(loRequetes, _connection)
            cmd.ExecuteNonQuery()
        End If
        ' Both DROPs run before the CREATE and their errors are ignored, so a missing table is not
        ' a failure. Any rows under these names are lost once the user answers Yes.
        dropRequete = "drop table " & I_table & ";"
        dropMiniMaxi = "drop table MiniMaxi" & I_table & ";"
        Try


            If I_drv.Substring(0, 2) = "My" Then
                loRequetes = " USE " & I_db
                cmd = New OdbcCommand(loRequetes, _connection)
                cmd.ExecuteNonQuery()
            End If
            Try
                cmd = New OdbcCommand(dropRequete, _connection)
                cmd.ExecuteNonQuery()

            Catch ex As Exception
            End Try

            Try
                cmd = New OdbcCommand(dropMiniMaxi, _connection)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try
        ' tstamp is the primary key, so a second insert with the same packedTime fails and is only
        ' logged by scharge_DB.
        dbloRequete = "CREATE table   " & I_table & " ( tstamp bigint NOT NULL,recdateUTC bigint,recdateTZ bigint,winddir real,windspeed real,windgust real,indoorhumidity real,outdoorhumidity real,indoortemperature real,outdoortemperature real,hioutdoortemperature real,lowoutdoortemperature real,barometricpressure real,evapotranspiration real,uvindex real,solarradiation real,windchill real,indoorheatindex real,outdoorheatindex real,dewpoint real,frostpoint real,sealevelpressure real,barometer3H real,pressurealtitude real,cloudbase real,airdensity real,virtualtemperature real,vaporpressure real,windrun real,windrundaily real,windrunmonthly real,windrunyearly real,moonphase real,daily_ET real, daily_UV real, daily_SolarRad  real,instantrain real ,rain_hourly real ,rain_daily real ,last24hrrain real,rain_monthly real,rain_yearly real ,rain_total real,rainrate real,hiuv real,hisolarrad real,hiTHSW real,lowTHSW real,hiTHW real,lowTHW real,degdaysheating real,degdayscooling real,degdaysheatingdaily real,degdayscoolingdaily real,degdaysheatingmonthly real,degdayscoolingmonthly real,degdaysheatingyearly real,degdayscoolingyearly real,ch1temperature real,ch1humidity real,ch2temperature real,ch2humidity real,ch3temperature real,ch3humidity real,   " & _
      "soil1temperature real,soil1moisture real,leaf1Wetness real,soil2temperature real,soil2moisture real,leaf2Wetness real,soil3temperature real,soil3moisture real,leaf3Wetness real,soil4temperature real,soil4moisture real,leaf4Wetness real,CONSTRAINT V" & I_table & "_pkey PRIMARY KEY (Tstamp))"
        If I_drv.Substring(0, 2) = "My" Then
            ' Appended only for "My" drivers; other dialects receive the plain CREATE.
            dbloRequete = dbloRequete & " ENGINE=InnoDB DEFAULT CHARSET=latin1;"
        End If

        ' Encode is applied here and again inside the Try; for an all-ASCII statement both passes
        ' leave the text unchanged.
        dbloRequete = Encode(dbloRequete)
        Try
            dbloRequete = Encode(dbloRequete)
            cmd = New OdbcCommand(dbloRequete, _connection)
            cmd.ExecuteNonQuery()

        Catch ex As Exception

            ' The CREATE failed; if the user agrees, both tables are dropped and the CREATE is
            ' sent once more.
            result = MsgBox("La table existe mais est sans doute vide" & vbCr & "Voulez-vous la détruire ?", MsgBoxStyle.YesNo, "Erreur")
            If result = MsgBoxResult.No Then Return False
            dropRequete = "drop table " & I_table & ";"
            dropMiniMaxi = "drop table MiniMaxi" & I_table & ";"
            Try

                If I_drv.Substring(0, 2) = "My" Then
                    loRequetes = " USE " & I_db
                    cmd = New OdbcCommand(loRequetes, _connection)
                    cmd.ExecuteNonQuery()
                End If

                cmd = New OdbcCommand(dropRequete, _connection)
                cmd.ExecuteNonQuery()
                Try
                    cmd = New OdbcCommand(dropMiniMaxi, _connection)
                    cmd.ExecuteNonQuery()
                Catch ex3 As Exception
                End Try

                cmd = New OdbcCommand(dbloRequete, _connection)
                cmd.ExecuteNonQuery()
            Catch ex2 As Exception
                result = MsgBox("La table n'a pas pu être créée !!!" & vbCr & ex2.ToString, MsgBoxStyle.Critical, "Erreur critique")
                Log(Date.Now.ToString & "La table n'a pas pu être créée !!!" & vbCr & ex2.ToString)
                If result = MsgBoxResult.No Then
                    Return False
                End If
            End Try

            ' Second pass: the MiniMaxi table is dropped again and the data-table CREATE repeated;
            ' errors are swallowed.
            dropRequete = "drop table MiniMaxi" & I_table & ";"
            Try
                cmd = New OdbcCommand(dropRequete, _connection)
                cmd.ExecuteNonQuery()
                cmd = New OdbcCommand(dbloRequete, _connection)
                cmd.ExecuteNonQuery()

            Catch ex4 As Exception
                ' Ignored: MiniMaxi may be gone already, and the data table may stand from above.
            End Try

        End Try
        ' The overall result depends only on creating the MiniMaxi table once the data-table steps
        ' are done.
        If Not NouvelleTableMiniMaxi() Then
            Return False
        Else
            Return True
        End If


    End Function
    ''' <summary>
    ''' Creates "MiniMaxi" plus the table name, keyed on tstamp. A failed CREATE drops that table
    ''' and tries once more; the result is False when the second attempt also fails or the
    ''' connection is closed.
    ''' </summary>
    Private Shared Function NouvelleTableMiniMaxi() As Boolean
        Dim dbloRequete As String
        Dim dropMiniMaxi As String
        Dim loRequetes As String
        If _connection.State = ConnectionState.Closed Then
            Return False
        End If
        If I_drv.Substring(0, 2) = "My" Then
            loRequetes = " USE " & I_db
            cmd = New OdbcCommand(loRequetes, _connection)
            cmd.ExecuteNonQuery()
        End If
        ' Each tracked extreme takes four columns: the value, then the TStamp_, recdate_ and
        ' recdateTZ_ of the moment it occurred; daily averages and totals follow.
        dbloRequete = "CREATE table  MiniMaxi" & I_table & " ( tstamp bigint NOT NULL,recdateUTC bigint,recdateTZ bigint,t_in_mini  real,TStamp_t_in_mini  bigint,recdate_t_in_mini  bigint,recdateTZ_t_in_mini  bigint,t_in_maxi  real,TStamp_t_in_maxi  bigint,recdate_t_in_maxi  bigint,recdateTZ_t_in_maxi  bigint,t_out_mini  real,TStamp_t_out_mini  bigint,recdate_t_out_mini  bigint,recdateTZ_t_out_mini  bigint,t_out_maxi  real,TStamp_t_out_maxi  bigint,recdate_t_out_maxi  bigint,recdateTZ_t_out_maxi  bigint,h_in_mini  real,TStamp_h_in_mini  bigint,recdate_h_in_mini  bigint,recdateTZ_h_in_mini  bigint,h_in_maxi  real,TStamp_h_in_maxi  bigint,recdate_h_in_maxi  bigint,recdateTZ_h_in_maxi  bigint,h_out_mini  real,TStamp_h_out_mini  bigint,recdate_h_out_mini  bigint,recdateTZ_h_out_mini  bigint,h_out_maxi  real,TStamp_h_out_maxi  bigint,recdate_h_out_maxi  bigint,recdateTZ_h_out_maxi  bigint,chill_mini  real,TStamp_chill_mini  bigint,recdate_chill_mini  bigint,recdateTZ_chill_mini  bigint,chill_maxi  real,TStamp_chill_maxi  bigint,recdate_chill_maxi  bigint,recdateTZ_chill_maxi  bigint,dew_mini  real,TStamp_dew_mini  bigint,recdate_dew_mini  bigint,recdateTZ_dew_mini  bigint,dew_maxi  real,TStamp_dew_maxi  bigint,recdate_dew_maxi  bigint,recdateTZ_dew_maxi  bigint,bar_mini  real,TStamp_bar_mini  bigint,recdate_bar_mini  bigint,recdateTZ_bar_mini  bigint,bar_maxi  real,TStamp_bar_maxi  bigint,recdate_bar_maxi  bigint,recdateTZ_bar_maxi  bigint,vent_maxi  real,TStamp_vent_maxi  bigint,recdate_vent_maxi  bigint,recdateTZ_vent_maxi  bigint,Gust_maxi  real,TStamp_Gust_maxi  bigint,recdate_Gust_maxi  bigint,recdateTZ_Gust_maxi  bigint,heat_mini  real,TStamp_heat_mini  bigint,recdate_heat_mini  bigint,recdateTZ_heat_mini  bigint,heat_maxi  real,TStamp_heat_maxi  bigint,recdate_heat_maxi  bigint,recdateTZ_heat_maxi  bigint,UV_maxi  real,TStamp_UV_maxi  bigint,recdate_UV_maxi  bigint,recdateTZ_UV_maxi  bigint,SolarRad_maxi  real,TStamp_SolarRad_maxi  bigint,recdate_SolarRad_maxi  bigint,recdateTZ_SolarRad_maxi  bigint,hiTHSW real,lowTHSW real,hiTHW real,lowTHW real,Rain_jour  real,t_in_moy  real,t_out_moy  real,h_in_moy  real,h_out_moy  real,chill_moy  real,dew_moy  real,bar_moy  real,vent_moy  real,gust_moy  real, UV_Dose_jour  real,SolarRad_Jour  real, ET_jour  real,DegdayHeat_Jour  real,DegdayCool_Jour  real,WindRun_Jour real," & _
        "soil1temperature_mini  real,TStamp_soil1temperature_mini  bigint,recdate_soil1temperature_mini  bigint,recdateTZ_soil1temperature_mini  bigint,soil1temperature_maxi  real,TStamp_soil1temperature_maxi  bigint,recdate_soil1temperature_maxi  bigint,recdateTZ_soil1temperature_maxi  bigint,soil2temperature_mini  real,TStamp_soil2temperature_mini  bigint,recdate_soil2temperature_mini  bigint,recdateTZ_soil2temperature_mini  bigint,soil2temperature_maxi  real,TStamp_soil2temperature_maxi  bigint,recdate_soil2temperature_maxi  bigint,recdateTZ_soil2temperature_maxi  bigint,soil3temperature_mini  real,TStamp_soil3temperature_mini  bigint,recdate_soil3temperature_mini  bigint,recdateTZ_soil3temperature_mini  bigint,soil3temperature_maxi  real,TStamp_soil3temperature_maxi  bigint,recdate_soil3temperature_maxi  bigint,recdateTZ_soil3temperature_maxi  bigint,soil1moisture_mini  real,TStamp_soil1moisture_mini  bigint,recdate_soil1moisture_mini  bigint,recdateTZ_soil1moisture_mini  bigint,soil1moisture_maxi  real,TStamp_soil1moisture_maxi  bigint,recdate_soil1moisture_maxi  bigint,recdateTZ_soil1moisture_maxi  bigint,soil2moisture_mini  real,TStamp_soil2moisture_mini  bigint,recdate_soil2moisture_mini  bigint,recdateTZ_soil2moisture_mini  bigint,soil2moisture_maxi  real,TStamp_soil2moisture_maxi  bigint,recdate_soil2moisture_maxi  bigint,recdateTZ_soil2moisture_maxi  bigint,soil3moisture_mini  real,TStamp_soil3moisture_mini  bigint,recdate_soil3moisture_mini  bigint,recdateTZ_soil3moisture_mini  bigint,soil3moisture_maxi  real,TStamp_soil3moisture_maxi  bigint,recdate_soil3moisture_maxi  bigint,recdateTZ_soil3moisture_maxi  bigint, CONSTRAINT MiniMaxi" & I_table & "_pkey PRIMARY KEY (Tstamp)) "

        Try
            If I_drv.Substring(0, 2) = "My" Then
                dbloRequete = dbloRequete & " ENGINE=InnoDB DEFAULT CHARSET=latin1;"
            End If

            dbloRequete = Encode(dbloRequete)
            cmd = New OdbcCommand(dbloRequete, _connection)
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            dropMiniMaxi = "drop table MiniMaxi" & I_table & ";"
            Try
                cmd = New OdbcCommand(dropMiniMaxi, _connection)
                cmd.ExecuteNonQuery()
                ' After the DROP, "My" drivers reselect the database before the second CREATE.
                If I_drv.Substring(0, 2) = "My" Then
                    loRequetes = " USE " & I_db
                    cmd = New OdbcCommand(loRequetes, _connection)
                    cmd.ExecuteNonQuery()
                End If
                cmd = New OdbcCommand(dbloRequete, _connection)
                cmd.ExecuteNonQuery()
                Return True
            Catch ex2 As Exception
                Return False
            End Try
        End Try
    End Function
    ''' <summary>
    ''' Tstamp and recdatetz of the newest stored row, zeros for an empty table. Uses the
    ''' connection as it stands.
    ''' </summary>
    Public Shared Function GetRecTs() As _RecTs
        Dim RecTs As New _RecTs
        ' "limit 1" after a descending sort on the first column returns the newest row. Errors are
        ' not caught and reach the caller.
        cmd = New OdbcCommand("select tstamp,recdatetz from " & I_table & " order by 1 desc limit 1;", _connection)
        Reader = cmd.ExecuteReader
        If Reader.Read Then
            RecTs.Tstamp = Reader("tstamp")
            RecTs.Recdatetz = Reader("recdatetz")
        End If
        Reader.Close()
        Return RecTs
    End Function
    ''' <summary>
    ''' Seeds Old_datarecord's accumulators from the newest stored row, so Calcul_standards
    ''' continues totals across restarts. An empty table leaves Old_datarecord unchanged and still
    ''' returns True; a NULL in any column makes the conversion throw and returns False.
    ''' </summary>
    Public Shared Function Last_DB_DATA() As Boolean
        Dim dbloRequete As String
        If _connection.State = ConnectionState.Closed Then : Return False : End If
        dbloRequete = "select Tstamp,recdatetz " & _
            ",rain_total,rain_yearly,rain_monthly,rain_daily" & _
          ",windspeed,windrunyearly,windrunmonthly,windrundaily" & _
          ", degdaysheatingdaily,degdaysheatingmonthly,degdaysheatingyearly,degdayscoolingdaily" & _
          ",degdayscoolingmonthly,degdayscoolingyearly,winddir" & _
           ", daily_ET, daily_UV, daily_SolarRad from " & _
           I_table & " order by 1 desc limit 1;"
        cmd = New OdbcCommand(dbloRequete, _connection)
        Reader = cmd.ExecuteReader
        ' limit 1 means the body runs at most once.
        While Reader.Read
            Try

                Old_datarecord.packedTime = Reader("tstamp")
                Old_datarecord.recdateTZ = Reader("recdatetz")
                Old_datarecord.rain_total = Reader("rain_total")
                Old_datarecord.rain_yearly = Reader("rain_yearly")
                Old_datarecord.rain_monthly = Reader("rain_monthly")
                Old_datarecord.rain_daily = Reader("rain_daily")
                Old_datarecord.windrunyearly = Reader("windrunyearly")
                Old_datarecord.windrunmonthly = Reader("windrunmonthly")
                Old_datarecord.windrundaily = Reader("windrundaily")
                Old_datarecord.windDirection = Reader("winddir")
                Old_datarecord.windSpeed = Reader("windspeed")
                Old_datarecord.daily_ET = Reader("daily_ET")
                Old_datarecord.daily_UV = Reader("daily_UV")
                Old_datarecord.daily_solarrad = Reader("daily_SolarRad")
                Old_datarecord.degdayscoolingyearly = Reader("degdayscoolingyearly")
                Old_datarecord.degdayscoolingmonthly = Reader("degdayscoolingmonthly")
                Old_datarecord.degdayscoolingdaily = Reader("degdayscoolingdaily")
                Old_datarecord.degdaysheatingyearly = Reader("degdaysheatingyearly")
                Old_datarecord.degdaysheatingmonthly = Reader("degdaysheatingmonthly")
                Old_datarecord.degdaysheatingdaily = Reader("degdaysheatingdaily")

            Catch ex As Exception
                Reader.Close()
                Return False
            End Try
        End While
        Reader.Close()
        Return True
    End Function
    ''' <summary>
    ''' Sums instantrain for rows stamped strictly after packedTime - 3600. With packedTime 7200,
    ''' rows 3601 to 7200 count and the row at 3600 does not. An empty window gives a NULL sum,
    ''' turned into 0; a closed connection also gives 0.
    ''' </summary>
    Private Shared Function pluie1H() As Single
        Dim DbloRequete As String
        If _connection.State = ConnectionState.Closed Then
            Return Nothing
        Else
            ' ULong subtraction throws an overflow exception when packedTime is below 3600;
            ' Calcul_standards catches it.
            DbloRequete = "select sum(instantrain) as R1H from " & I_table & " where tstamp > " & DataRecord.packedTime - 3600 & " ;"
            cmd = New OdbcCommand(DbloRequete, _connection)
            Reader = cmd.ExecuteReader
            Reader.Read()
            Try
                If IsDBNull(Reader("R1H")) Then
                    pluie1H = 0
                Else
                    pluie1H = Reader("R1H")
                End If
            Catch ex As Exception
            End Try
            Reader.Close()
        End If
    End Function
    ''' <summary>
    ''' Counts rows stamped at or after DataRecordLive - 3600 (inclusive, unlike pluie1H). A count
    ''' of 0 becomes 12; a failed query keeps the previous nbRecPerHour; the result is True unless
    ''' the connection is closed.
    ''' </summary>
    Public Shared Function LastHourdata() As Boolean
        Dim DbloRequete As String
        If _connection.State = ConnectionState.Closed Then
            Return False
        Else
            DbloRequete = "select count(*) as nbrecperhour from " & I_table & " where tstamp >= " & DataRecordLive - 3600 & " ;"

            Try
                cmd = New OdbcCommand(DbloRequete, _connection)
                Reader = cmd.ExecuteReader
                Reader.Read()

                nbRecPerHour = Reader("nbrecperhour")
                If IsDBNull(Reader("nbrecperhour")) Or nbRecPerHour = 0 Then
                    nbRecPerHour = 12
                    Reader.Close()
                    Return True
                End If
                Reader.Close()

            Catch ex As Exception
            End Try

            Return True

        End If
    End Function
    ''' <summary>
    ''' Appends one line to METEO_LOG through file number 2. Any error, including that number
    ''' already being open, drops the line silently. The function never sets its result, so it
    ''' returns False.
    ''' </summary>
    Public Shared Function Log(ByVal Ligne As String) As Boolean
        Try
            FileOpen(2, METEO_LOG, OpenMode.Append, OpenAccess.Write)
            PrintLine(2, Ligne)
            FileClose(2)

        Catch ex As System.Exception
        End Try
    End Function
    ''' <summary>
    ''' Rain over the 86400 seconds before DataRecordLive, lower bound excluded. An empty window
    ''' gives a NULL sum whose conversion to Single throws, so the catch returns 0.
    ''' </summary>
    Public Shared Function Pluie24H() As Single
        Dim DbloRequete As String
        Dim Rain24 As Single
        Try ' Pluie sur les dernières 24h
            DbloRequete = "select sum(instantrain) as rain from " & I_table & " where tstamp > " & DataRecordLive - 86400 & " ;"
            cmd = New OdbcCommand(DbloRequete, _connection)
            Reader = cmd.ExecuteReader
            Reader.Read()
            Rain24 = Reader("rain")
            If (IsDBNull(Rain24)) Then
                Rain24 = 0
            End If
            Reader.Close()
            Return Rain24

        Catch ex As Exception
            If Not IsNothing(Reader) Then Reader.Close()
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Current sea-level pressure minus that of the oldest row in the last 10800 seconds. Example:
    ''' 1015.2 now and 1013.0 then give 2.2. With no rows, reading the value throws and 0 is
    ''' returned.
    ''' </summary>
    Public Shared Function Baro3H() As Double
        Dim DbloRequete As String
        Try ' Baro il y a 3H
            DbloRequete = "select tstamp,sealevelpressure from " & I_table & " where tstamp >= " & DataRecordLive - 10800 & " order by 1 asc limit 1;"
            cmd = New OdbcCommand(DbloRequete, _connection)
            Reader = cmd.ExecuteReader
            Reader.Read()
            Baro3H = DataRecord.sealevelpressure - CDbl(Reader("sealevelpressure"))
            Reader.Close()

        Catch ex As Exception
            If Not IsNothing(Reader) Then Reader.Close()
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Outdoor temperature of the newest row stamped at or after DataRecordLive; with no such row,
    ''' reading throws and 0 is returned.
    ''' </summary>
    Public Shared Function LastOutdoorTemp() As Single
        Dim DbloRequete As String
        Try
            DbloRequete = "select outdoortemperature from " & I_table & " where tstamp >= " & DataRecordLive & " order by tstamp desc limit 1;"
            cmd = New OdbcCommand(DbloRequete, _connection)
            Reader = cmd.ExecuteReader
            Reader.Read()
            LastOutdoorTemp = Reader("outdoortemperature")
            Reader.Close()

        Catch ex As Exception
            If Not IsNothing(Reader) Then Reader.Close()
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Ensures the table exists (NouvelleTable creates it), records max(tstamp) in TstampInit and
    ''' loads the newest row into Old_datarecord. Returns False only while retry stays set or when
    ''' table creation fails.
    ''' </summary>
    Public Shared Function TestTS1() As Boolean
        Dim DbloRequete As String
        Dim tables As String
        Try
            If _connection.State = ConnectionState.Closed Then : Connexion_DB() : End If
            If retry Then : Return False : End If


            tables = "SELECT TABLE_NAME FROM information_schema.TABLES WHERE table_name=? and TABLE_SCHEMA=?"
            cmd = New OdbcCommand(tables, _connection)
            cmd.Parameters.AddWithValue("@table", If(I_table, ""))
            cmd.Parameters.AddWithValue("@schema", If(I_db, ""))
            Reader = cmd.ExecuteReader
            Try

                ' When the table is absent, Read returns False and indexing the empty reader
                ' throws, which sends control to NouvelleTable in the catch.
                Reader.Read()
                Reader("table_name").ToString()
                Reader.Close()

            Catch ex As Exception
                Reader.Close()
                If Not NouvelleTable() Then
                    Return False
                End If

            End Try
        Catch ex As Exception
            If Not NouvelleTable() Then
                Return False
            End If
        End Try

        Try
            DbloRequete = "select max(tstamp) as tstamp from " & I_table & " ;"
            cmd = New OdbcCommand(DbloRequete, _connection)
            Reader = cmd.ExecuteReader
            Reader.Read()
            ' An empty table yields a NULL maximum whose conversion throws; the catch closes the
            ' reader and the method still returns True.
            TstampInit = Reader("tstamp")
            Reader.Close()
            If IsDBNull(TstampInit) Then
                Return True
            Else
                ' Last_DB_DATA returning False still ends with True at the bottom, so a newest row
                ' that cannot be read does not stop start-up.
                If Last_DB_DATA() Then : Return True : End If
            End If
        Catch ex As Exception
            If Not IsNothing(Reader) Then Reader.Close()
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Reads the newest MiniMaxi row. Returns False when its indoor temperature and humidity minima
    ''' and their stamps are all zero, True otherwise. Both normal paths close the connection; an
    ''' exception returns True and leaves the connection open.
    ''' </summary>
    Public Shared Function Check_minimaxi() As Boolean
        Dim DbloRequete As String
        Try
            If _connection.State = ConnectionState.Closed Then
                Return False
            End If

            DbloRequete = "select max(tstamp) as tstamp from minimaxi" & I_table & " ;"
            cmd = New OdbcCommand(DbloRequete, _connection)
            Reader = cmd.ExecuteReader
            Reader.Read()
            TS_minimaxi = Reader("tstamp")

            Reader.Close()
            ' vérif si null
            DbloRequete = "select t_in_mini as Tm,TStamp_t_in_mini as Tts, h_in_mini as Hm,TStamp_h_in_mini as Hts" & _
            " from minimaxi" & I_table & " where tstamp=" & TS_minimaxi & " ;"
            cmd = New OdbcCommand(DbloRequete, _connection)
            Reader = cmd.ExecuteReader
            Reader.Read()
            If (CULng(Reader("Tm")) = 0) And (CSng(Reader("Tts")) = 0) And (CSng(Reader("Hm")) = 0) And (CSng(Reader("Hts")) = 0) Then
                Reader.Close()
                DéConnexion_DB()
                Return False
            End If
            Reader.Close()

            DéConnexion_DB()
            Return True
        Catch ex As System.Exception
            If Not IsNothing(Reader) Then Reader.Close()
            Return True
        End Try

    End Function
    Public Shared Function GetUtcOffsetHours(ByVal LaDate As DateTime) As Short

        Dim tz2 As TimeZone
        tz2 = System.TimeZone.CurrentTimeZone


        GetUtcOffsetHours = tz2.GetUtcOffset(LaDate).ToString.Substring(0, 2)
        GetUtcOffsetHours = 1
    End Function
    ''' <summary>
    ''' Parses a digit string laid out yyyyMMddHHmm (at least 12 characters) as local time and
    ''' converts it to UTC. The epoch is also converted as local time, so the result is the
    ''' wall-clock seconds less the change in UTC offset between 1970-01-01 and that date. In a zone
    ''' one hour ahead, "197001010000" gives 0.
    ''' </summary>
    Public Shared Function DateToTimestamp(ByRef Recdate As String) As ULong
        ' retour avec offset UTZ
        Dim td, td1, epoch As DateTime

        ' Each Substring is converted implicitly to Integer; a non-digit character throws
        ' InvalidCastException and an out-of-range field throws ArgumentOutOfRangeException.
        td1 = New DateTime(Recdate.Substring(0, 4), Recdate.Substring(4, 2), Recdate.Substring(6, 2), Recdate.Substring(8, 2), Recdate.Substring(10, 2), 0)

        td = td1.ToUniversalTime
        epoch = New DateTime(1970, 1, 1, 0, 0, 0).ToUniversalTime

        Return (DateDiff("s", epoch, td))

    End Function
    ''' <summary>
    ''' Only the epoch is shifted, not the parsed date, so the result is the wall-clock seconds plus
    ''' the local offset at 1970-01-01. In a zone one hour ahead, "197001010000" gives 3600.
    ''' </summary>
    Public Shared Function Dat2TsTZ(ByRef Recdate As String) As ULong
        Dim td1, epoch As DateTime

        td1 = New DateTime(Recdate.Substring(0, 4), Recdate.Substring(4, 2), Recdate.Substring(6, 2), Recdate.Substring(8, 2), Recdate.Substring(10, 2), 0)

        epoch = New DateTime(1970, 1, 1, 0, 0, 0).ToUniversalTime

        Return (DateDiff("s", epoch, td1))

    End Function
    Public Shared Function TimestampToDate(ByRef _UnixTimeStamp As ULong) As String
        'retour UTC
        Dim origin As New DateTime(1970, 1, 1, 0, 0, 0)
        ' No zone conversion: 3600 gives "197001010100" whatever the local zone.
        Return Format(origin.AddSeconds(_UnixTimeStamp), "yyyyMMddHHmm")
    End Function
    Public Shared Function TimestampToLocalDate(ByRef _UnixTimeStamp As ULong) As String
        ' rendu dans fuseau local
        Dim origin As New DateTime(1970, 1, 1, 0, 0, 0)
        ' The sum is treated as UTC and moved to local time. In a zone one hour ahead, 0 gives
        ' "197001010100".
        Return Format(origin.AddSeconds(_UnixTimeStamp).ToLocalTime, "yyyyMMddHHmm")
    End Function
    ''' <summary>
    ''' Averages solarradiation over rows whose recdatetz is at or after the record's local
    ''' midnight, formed as "YYYYMMDD" + "0000" from the first eight digits. Query errors are
    ''' swallowed; the result is False only when the connection is closed.
    ''' </summary>
    Public Shared Function calc_rad() As Boolean
        Dim Requete As String = ""
        If _connection.State = ConnectionState.Closed Then : Return False : End If
        ' Built outside the Try, so a recdateTZ shorter than eight digits throws out of the
        ' method.
        Requete = "SELECT avg(solarradiation) FROM " & I_table & " WHERE recdatetz >= " & DataRecord.recdateTZ.ToString.Substring(0, 8) & "0000 ;"

        Try
            cmd = New OdbcCommand(Requete, _connection)
            Reader = cmd.ExecuteReader
            Reader.Read()
            DataRecord.daily_solarrad = Reader(0)
        Catch ex As Exception
        End Try
        If Not IsNothing(Reader) Then Reader.Close()
        Return True
    End Function
    ''' <summary>
    ''' Fills every derived field of DataRecord in place. calc_rad and LastHourdata run first so
    ''' daily_solarrad and nbRecPerHour are ready. Any exception in the main block is logged and the
    ''' fields computed so far are kept; after the first two checks the result is True.
    ''' </summary>
    Public Shared Function Calcul_standards() As Boolean
        ' Calcul des données standards

        If _connection.State = ConnectionState.Closed Then : Connexion_DB() : End If

        If Not calc_rad() Then : Return False : End If
        If Not LastHourdata() Then : Return False : End If


        Try

            ' Estimated only when the record has no rate and vp2 is False. Example: rain 0.2 with
            ' 12 records an hour gives 2.4.
            If DataRecord.hiRainRate = 0 Then
                If Not DataRecord.vp2 Then
                    DataRecord.hiRainRate = (DataRecord.rain) * nbRecPerHour
                End If
            End If

            ' The cap comes after the rain-rate estimate, so it limits only the windrun division
            ' below.
            If nbRecPerHour > 255 Then : nbRecPerHour = 255 : End If

            ' With a station pressure, a missing sea-level value is derived from it; with no
            ' station pressure, the station value is derived from sea level. Example: 1000 at
            ' Altitude 100 gives about 1012.05.
            If Not DataRecord.barometer = 0 Then
                If DataRecord.sealevelpressure = 0 Then
                    DataRecord.sealevelpressure = Prel(DataRecord.barometer, Altitude)
                End If
            Else
                DataRecord.barometer = Barom(DataRecord.sealevelpressure, Altitude)

            End If
            ' Below -100 the reading is taken as invalid, and the previous record's current, low
            ' and high temperatures are reused so later formulas get a plausible value.
            If DataRecord.outsideTemp < -100 Then
                DataRecord.outsideTemp = Old_datarecord.outsideTemp
                DataRecord.lowOutsideTemp = Old_datarecord.lowOutsideTemp
                DataRecord.hiOutsideTemp = Old_datarecord.hiOutsideTemp

            End If
            ' Point de rosée
            DataRecord.prose = PtRosee(DataRecord.outsideTemp, DataRecord.outsideHum)
            ' Frost point is computed from the dew point just above, so these two lines must stay
            ' in this order.
            DataRecord.frostpoint = FrostPoint(DataRecord.outsideTemp, DataRecord.prose)


            ' Point de rosée Interieur
            DataRecord.insidedewpoint = PtRosee(DataRecord.insideTemp, DataRecord.insideHum)
            ' Pression de vapeur
            DataRecord.vaporpressure = VaporPress(DataRecord.prose)
            ' Densité de l'air
            DataRecord.airdensity = AirDensity(DataRecord.barometer, DataRecord.outsideTemp, DataRecord.vaporpressure)
            ' Temp virtuelle
            If DataRecord.virtualtemperature = 0 Then
                DataRecord.virtualtemperature = VirtualT(DataRecord.barometer, DataRecord.outsideTemp, DataRecord.vaporpressure)
            End If

            ' altitude base de condensation
            DataRecord.cloudbase = CloudBase(DataRecord.outsideTemp, DataRecord.prose)
            ' chill
            DataRecord.windchill = WindChill(DataRecord.outsideTemp, DataRecord.windSpeed)
            '  Heat
            DataRecord.outheatindex = DataRecord.outsideTemp
            ' Humidex replaces plain temperature only above 25 with humidity above 40; otherwise
            ' the index equals the temperature.
            If DataRecord.outsideTemp > 25 And DataRecord.outsideHum > 40 Then
                DataRecord.outheatindex = Humidex(DataRecord.outsideTemp, DataRecord.prose)
            End If

            DataRecord.inheatindex = DataRecord.insideTemp
            If DataRecord.insideTemp > 25 And DataRecord.insideHum > 40 Then
                DataRecord.inheatindex = Humidex(DataRecord.insideTemp, DataRecord.insidedewpoint)
            End If

            DataRecord.pressaltitude = PressAltitude(DataRecord.barometer)


            ' The current record is not stored yet, so the 3-hour difference is taken against rows
            ' already in the table.
            DataRecord.barometer3h = Baro3H()

            ' MoonPhase:
            DataRecord.moonphase = Moon(DataRecord.packedTime)

            ' CoolDegDay
            DataRecord.degdayscooling = 0
            DataRecord.degdaysheating = 0
            If DataRecord.outsideTemp < TriggerHeat Then
                ' Example: TriggerHeat 18, temperature 8, archiveInterval 5 gives 10 / 5 / 24 ≈
                ' 0.0833. An interval of 0 gives infinity rather than an exception, since the
                ' division is floating-point.
                DataRecord.degdaysheating = ((TriggerHeat - DataRecord.outsideTemp) / DataRecord.archiveInterval) / 24
            End If
            If DataRecord.outsideTemp > TriggerCool Then
                DataRecord.degdayscooling = ((DataRecord.outsideTemp - TriggerCool) / DataRecord.archiveInterval) / 24
            End If

            ' WindRun 
            DataRecord.windrun = DataRecord.windSpeed / nbRecPerHour
            ' A previous recdateTZ under ten digits (0 after a reset) becomes 100000000, whose day
            ' and month digits read "00" and year digits "1000", so the comparisons below start
            ' new daily, monthly and yearly totals instead of Substring throwing on a short
            ' string.
            If Old_datarecord.recdateTZ < 1000000000 Then
                Old_datarecord.recdateTZ = 100000000
            End If
            ' Only the two day digits are compared; a different day starts each daily total from
            ' this record, the same day adds this record onto the previous totals.
            If DataRecord.recdateTZ.ToString.Substring(6, 2) <> Old_datarecord.recdateTZ.ToString.Substring(6, 2) Then
                DataRecord.daily_ET = DataRecord.ET
                DataRecord.daily_UV = DataRecord.UV
                DataRecord.daily_solarrad = DataRecord.solarRad
                DataRecord.rain_daily = DataRecord.rain
                DataRecord.windrundaily = DataRecord.windrun
                DataRecord.degdaysheatingdaily = DataRecord.degdaysheating
                DataRecord.degdayscoolingdaily = DataRecord.degdayscooling
            Else
                DataRecord.windrundaily = Old_datarecord.windrundaily + DataRecord.windrun
                DataRecord.rain_daily = Old_datarecord.rain_daily + DataRecord.rain
                DataRecord.daily_ET = Old_datarecord.daily_ET + DataRecord.ET
                DataRecord.daily_UV = Old_datarecord.daily_UV + DataRecord.UV
                DataRecord.degdaysheatingdaily = Old_datarecord.degdaysheatingdaily + DataRecord.degdaysheating
                DataRecord.degdayscoolingdaily = Old_datarecord.degdayscoolingdaily + DataRecord.degdayscooling
            End If

            ' rain.MONTH and deg ,days.month
            If (DataRecord.recdateTZ.ToString.Substring(4, 2) <> Old_datarecord.recdateTZ.ToString.Substring(4, 2)) Then
                DataRecord.rain_monthly = 0
                DataRecord.windrunmonthly = DataRecord.windrun
                DataRecord.rain_monthly = DataRecord.rain
                DataRecord.windrunmonthly = DataRecord.windrun
                DataRecord.degdaysheatingmonthly = DataRecord.degdaysheating
                DataRecord.degdayscoolingmonthly = DataRecord.degdayscooling
            Else
                DataRecord.degdaysheatingmonthly = Old_datarecord.degdaysheatingmonthly + DataRecord.degdaysheating
                DataRecord.degdayscoolingmonthly = Old_datarecord.degdayscoolingmonthly + DataRecord.degdayscooling
                DataRecord.windrunmonthly = Old_datarecord.windrunmonthly + DataRecord.windrun
                If Not PluieTot Then
                    ' Assigned from the previous total rather than added in place, so the same
                    ' assignment at the end gives the same value.
                    DataRecord.rain_total = Old_datarecord.rain_total + DataRecord.rain
                End If
                DataRecord.rain_monthly = Old_datarecord.rain_monthly + DataRecord.rain
            End If
            ' rain.Year and deg ,days.year
            If (DataRecord.recdateTZ.ToString.Substring(0, 4) <> Old_datarecord.recdateTZ.ToString.Substring(0, 4)) Then
                DataRecord.rain_yearly = DataRecord.rain
                DataRecord.windrunyearly = DataRecord.windrun
                DataRecord.degdaysheatingyearly = DataRecord.degdaysheating
                DataRecord.degdayscoolingyearly = DataRecord.degdayscooling
            Else
                DataRecord.degdaysheatingyearly = Old_datarecord.degdaysheatingyearly + DataRecord.degdaysheating
                DataRecord.degdayscoolingyearly = Old_datarecord.degdayscoolingyearly + DataRecord.degdayscooling
                DataRecord.windrunyearly = Old_datarecord.windrunyearly + DataRecord.windrun
                DataRecord.rain_yearly = Old_datarecord.rain_yearly + DataRecord.rain
            End If
            If IsDBNull(pluie1H()) Then
                DataRecord.rain_1hour = DataRecord.rain
            Else
                ' The stored hour plus the current rain, which is not yet in the table; pluie1H is
                ' queried a second time here.
                DataRecord.rain_1hour = pluie1H() + DataRecord.rain
            End If
            If IsDBNull(Pluie24H()) Then
                DataRecord.last24hrrain = DataRecord.rain
            Else
                ' Same pattern over 24 hours; Pluie24H already returns 0 for an empty window.
                DataRecord.last24hrrain = Pluie24H() + DataRecord.rain
            End If
            If Not PluieTot Then
                DataRecord.rain_total = Old_datarecord.rain_total + DataRecord.rain
            End If

            ' total db = old total + rain
        Catch ex As Exception
            ' Logged with the record's recdateTZ so the failing record can be found.
            Log(DataRecord.recdateTZ.ToString & vbCr & ex.ToString)
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Natural logarithm divided by ln 10. Zero gives negative infinity and a negative number gives
    ''' NaN.
    ''' </summary>
    Public Shared Function Log10(ByRef number As Double) As Double
        Return Math.Log(number) / 2.30258509299405# 'ln(number)/ln(10)

    End Function
    Public Shared Function F2C(ByVal F As Single) As Single
        ' Example: 212 gives 100.0 and 32 gives 0.0.
        Return Math.Round((F - 32) / 1.8F, 1)
    End Function
    Public Shared Function Hg2hPa(ByVal Hg As Single) As Single
        ' Example: 30000 gives about 1015.92.
        Return Hg * 0.0338639
    End Function
    Public Shared Function In2cm(ByVal Inch As Single) As Double
        ' Example: 1 gives 2.54. The value is rounded to two decimals, then widened from Single to
        ' Double.
        Return CSng(Math.Round(Inch * 2.54F, 2))
    End Function
    Private Shared Function VaporPress(ByVal PRose As Double) As Double
        ' Vapour pressure at the dew point, rounded to one decimal. Example: a dew point of 0
        ' gives 6.1078, stored as 6.1.
        Return CSng(Math.Round((6.1078 * (10 ^ ((7.5 * PRose) / (237.3 + PRose)))), 1))
        'hPa
    End Function
    Private Shared Function VaporPressSatur(ByVal TempO As Single) As Double
        ' pression saturante de vapeur = E(T)
        Return CSng(6.1078 * (10 ^ ((7.5 * TempO) / (TempO + 237.7))))
    End Function
    Private Shared Function AirDensity(ByVal PA As Single, ByVal T As Single, ByVal Press As Double) As Double
        ' AirDensity
        Dim Vp As Double
        Vp = 6.1078 * (10 ^ ((7.5 * T) / (T + 237.3)))
        ' Dry-air term plus vapour term, each over the absolute temperature; the vapour pressure
        ' comes from the temperature itself. Example: 1013.25 at 0 °C gives 1.2923 + 0.0048 ≈
        ' 1.2971.
        Return CSng(Math.Round(((PA * 100) / (287.05 * (T + 273.15))) + ((Vp * 100) / (461.495 * (T + 273.15))), 4))
        'kg/m3

    End Function
    Private Shared Function Evapo(ByVal VP As Single, ByVal VPA As Single, ByVal V As Single) As Single
        Return Math.Round((484 * (1 + 0.6 * (V / 3.6) * (VPA - VP))) / 10, 1)
        ' formule source française (anemometre en Km/h)
        '       mm/j

    End Function
    Private Shared Function VirtualT(ByVal PA As Single, ByVal T As Single, ByVal Press As Double) As Double
        ' Example: 20 °C, vapour pressure 23.4 and pressure 1013 give 293.15 / 0.99127 - 273.15 ≈
        ' 22.6.
        Return CSng(Math.Round(((T + 273.15F) / (1 - (0.378 * (Press / PA))) - 273.15), 1))
        ' DEGREC
    End Function
    Private Shared Function PtRosee(ByVal T As Single, ByVal H As Single) As Single
        Dim Vp As Single
        Vp = 6.1078 * (10 ^ ((7.5 * T) / (T + 237.3)))

        ' Vp × H / 611 is the ratio of the actual vapour pressure to 6.11, with H in percent.
        ' Example: 20 °C and 50 % give Vp ≈ 23.38, ratio ≈ 1.913, log ≈ 0.2818, dew point ≈ 9.3. A
        ' humidity of 0 makes the log negative infinity and the result NaN.
        Return Math.Round((237.7 * Log10((Vp * H) / 611)) / (7.5 - Log10((Vp * H) / 611)), 1)
        ' DEGREC
    End Function

    Private Shared Function CloudBase(ByVal T As Single, ByVal Prose As Double) As Single
        ' Example: 20 °C with dew point 9.3 gives 10.7 × 1000 / 8.01 ≈ 1336.
        CloudBase = Math.Round(((T - Prose) * 1000) / 8.01, 0)
        'mètres
    End Function
    Private Shared Function WindChill(ByVal T As Single, ByVal V As Single) As Single
        Dim result As Single = T
        ' normes américaines : vitesse vent  > mph     température < Fahrenheit
        ' à partir -7°C et >
        If V > 5 And T < 5 Then
            ' Windchill Canada
            result = Math.Round((13.12 + (0.6215 * T) - 11.37 * (V ^ 0.16) + (0.3965 * T) * (V ^ 0.16)), 1) 'kmh °C 
        End If
        Return result
    End Function
    Public Shared Function Prel(ByVal P As Single, ByVal A As Single) As Single
        ' Barom below is its inverse. Example: 1000 at altitude 100 gives 1012.0482, and Barom
        ' takes it back to 1000.
        Prel = P + A * 0.120482F 'hpa
    End Function
    Public Shared Function Barom(ByVal P As Single, ByVal A As Single) As Single
        Barom = P - A * 0.120482F 'hpa
    End Function
    Private Shared Function PressAltitude(ByVal P As Single) As Single
        ' 1013.25 gives 0. Example: 900 gives about 988; a pressure of 0 gives 44307.69.
        Return (1 - ((P / 1013.25) ^ 0.190263)) * 44307.69

    End Function
    Private Shared Function Humidex(ByVal T As Single, ByVal Prose As Double) As Single
        ' humidex si T>25°      ' prose c' est en °Celsius
        Dim result As Single = T
        If T > 25 Then
            ' The exponential gives a vapour pressure from the dew point, and half a point
            ' (0.5555) is added per unit above 10. Example: 30 °C with dew point 20 gives about 30
            ' + 7.57 = 37.6.
            result = Math.Round(T + (0.5555 * (6.11 * Math.Exp(5417.753 * (0.0036608 - 1 / (273.16 + Val(Prose)))) - 10)), 1)
        End If
        Return result

    End Function
    Public Shared Function FrostPoint(ByRef T As Single, ByRef Prose As Single) As Single
        Dim TT As Double = 1
        ' Point de givre pt de givre
        If T < 0 Then
            ' TT stays 1 at or above 0; below 0 it is minus the log of the magnitude, so -10 gives
            ' -1.
            TT = -Log10(-T)
        End If
        ' Adding 0.001 keeps a temperature of exactly 0 from dividing by zero.
        FrostPoint = Prose + (2671.02 / (2954.61 / (T + 0.001) + 2.193665 * TT - 13.3448) - T)
        ' Clamped to at most 0. Example: 20 °C with dew point 9.3 gives about 8.86, returned as 0.
        If FrostPoint > 0 Then
            FrostPoint = 0
        End If

        Return Math.Round(FrostPoint, 4)
    End Function

    ''' <summary>
    ''' Returns 2 when the timestamp lies between annees(year, 0) and annees(year, 1), inclusive,
    ''' and 1 otherwise. The year is taken from the timestamp, so that year's row must already have
    ''' been filled.
    ''' </summary>
    Private Shared Function HeureEte(ByVal timestamp As ULong) As Integer
        '   Retourne 1 pour heure d'Hiver et 2 pour heure d'été
        Dim retour As Integer = 1
        Dim TDet, TDe, TDe1 As DateTime

        TDet = New DateTime(1970, 1, 1, 0, 0, 0)
        TDe = TDet.ToUniversalTime

        TDe1 = TDe.AddSeconds(timestamp)

        If timestamp >= annees(TDe1.Year, 0) And timestamp <= annees(TDe1.Year, 1) Then
            retour = 2
        End If

        Return retour
    End Function
    Private Shared Function CalcHeureEte(ByVal annee As Integer) As Integer
        Dim DateChgHeure As String
        Dim TSDet, TSDe As DateTime
        TSDet = New DateTime(1970, 1, 1, 0, 0, 0)
        TSDe = TSDet.ToUniversalTime

        ' Parsed with CDate under the current culture, so the text is read as day/month only where
        ' that culture puts the day first.
        DateChgHeure = "25/03/" & annee & " 02:00:00"
        ' With Monday = 1 … Sunday = 7, 32 - jj is the last Sunday of the month. A Sunday on the
        ' 25th gives 25; a Monday gives 31.
        Dim jj As Short = Weekday(DateChgHeure, vbMonday)

        ' Summer-time start at 02:00 local on that Sunday, converted to UTC seconds against the
        ' same locally shifted epoch as HeureEte uses.
        annees(annee, 0) = DateDiff("s", TSDe, CDate(32 - jj & DateChgHeure.Substring(2)).ToUniversalTime)


        ' jour 25 mois 10 année n du dimanche  à 03h00      Fin heure d'été
        DateChgHeure = "25/10/" & annee & " 02:00:00"
        jj = Weekday(DateChgHeure, vbMonday)
        ' Same rule for October gives the end of summer time, stored in column 1.
        annees(annee, 1) = DateDiff("s", TSDe, CDate(32 - jj & DateChgHeure.Substring(2)).ToUniversalTime)

    End Function
    Public Shared Function Moon(ByVal TS As ULong) As Double

        Dim moondate As DateTime = TS2Datetime(TS)
        ' Days elapsed since 1600-01-01 as a fraction, from the timestamp read without zone
        ' conversion.
        Dim dt As Double = moondate.Subtract(#1/1/1600#).TotalDays
        Dim K = dt * 0.03386319 - 12.5
        ' IEEERemainder returns the difference from the nearest whole number, in [-0.5, 0.5]. A
        ' negative fraction is wrapped by adding 29.53059: K = 3.7 gives -0.3, P ≈ -8.86, result ≈
        ' 20.67.
        Dim P = Math.IEEERemainder(K, 1) * 29.53059
        If P < 0 Then
            Return 29.53059 + P
        Else
            Return P
        End If
    End Function
    Private Shared Function TS2Datetime(ByVal TS As ULong) As DateTime
        Dim origin As New DateTime(1970, 1, 1, 0, 0, 0, 0)
        ' Kind stays Unspecified and no zone conversion is applied, matching TimestampToDate.
        Return origin.AddSeconds(TS)

    End Function
End Class
