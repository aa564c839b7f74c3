' Keeps the current day's extremes, averages and totals for weather readings in module-level
' arrays, and mirrors them into one row of the minimaxi table for each day. A day is identified by
' the first eight characters of RecDateTZ. recup_minmax reloads the stored extremes from the
' newest row, and Get_MinMax points CurrentRecord at a row. For each incoming Db.DataRecord,
' Charge_MinMax does one of two things: it opens a new row through InsertMinMax and seeds every
' slot with Init_Sonde, or it folds the reading in with traite_Sonde. Charge_MinMax then calls
' CalcAvg, which recomputes averages and totals from the archive table, and UpdateMinMax, which
' writes every slot to the row whose tstamp equals CurrentRecord.Tstamp. All methods share one
' command and one reader field, and they return early when Db._connection is closed.
Imports System.Data.Odbc
Imports System.Text

Public Module MinMax
    ''' <summary>
    ''' Shared by every method in the module. Each query replaces cmd, and each read also replaces
    ''' Reader, so calls into this module must not overlap.
    ''' </summary>
    Dim cmd As OdbcCommand
    Dim Reader As OdbcDataReader

    ''' <summary>
    ''' One tracked extreme: its value plus the reading time as a packed timestamp, a UTC date and a
    ''' local date. The two dates are derived from the timestamp through Db.
    ''' </summary>
    Public Structure _SONDE
        Public ValSonde As Single
        Public Tstamp As ULong
        Public RecDate As ULong
        Public RecDateTZ As ULong
    End Structure
    ''' <summary>
    ''' Holds only a value with no time. It is used for averages (SondeAvg) and daily totals
    ''' (SondeJour), which CalcAvg recomputes from SQL rather than tracking reading by reading.
    ''' </summary>
    Public Structure _AVG_SONDE
        Public ValSonde As Single
    End Structure
	''' <summary>
	''' CurrentRecord uses the first three fields to name the minimaxi row being filled. Tstamp is
	''' the key for the UPDATE's WHERE clause, for the range start in CalcAvg, and for the lookup in
	''' Get_MinMax.
	''' </summary>
	Public Structure _MINMAX
		Public Tstamp As ULong
		Public RecDate As ULong
		Public RecDateTZ As ULong
		Public Moy As ULong
	End Structure

	''' <summary>
	''' VBFixedArray does not allocate storage in VB.NET, so these arrays start as Nothing and the
	''' aliases below copy Nothing. Real storage exists only after recup_minmax, Charge_MinMax or
	''' CalcAvg runs ReDim, and from then on each name holds its own array.
	''' </summary>
	<VBFixedArray(50)> Dim Sonde() As _SONDE
	<VBFixedArray(50)> Dim AvgSonde() As _AVG_SONDE
	<VBFixedArray(50)> Dim JourSonde() As _AVG_SONDE
	''' <summary>
	''' Slots are indexed from 1, and index 0 is not used by this module. Going by the columns they
	''' feed: 1 inside temperature, 2 outside temperature, 3 inside humidity, 4 outside humidity, 5
	''' chill, 6 dew, 7 pressure, 8-10 soil temperatures, 11-13 soil moisture, 14 wind, 15 gust, 16
	''' UV high, 17 solar high, 26 heat index, and 27-30 THSW/THW highs and lows.
	''' </summary>
	Dim SondeMin() As _SONDE = Sonde
    Dim SondeMax() As _SONDE = Sonde
    Dim SondeAvg() As _AVG_SONDE = AvgSonde
    Dim SondeJour() As _AVG_SONDE = JourSonde
    Public MinMax1 As _MINMAX
	''' <summary>
	''' Zero until Get_MinMax finds a row or Charge_MinMax starts a new day. A zero RecDateTZ makes
	''' Charge_MinMax create a new row.
	''' </summary>
	Public CurrentRecord As _MINMAX
	Public TstampStart As ULong
	Public RecdateStart As ULong
	Public RecdateTZStart As ULong

	'***************************************************************************************
	'INIT MinMax TABLES 
	'***************************************************************************************
    Public Function Init_Sonde(ByVal Value As Single, ByVal i As Integer) As Boolean

        ' Restarts slot i so that minimum and maximum both equal Value, stamped with the current
        ' record's packedTime and the dates Db derives from it. The slot must already exist, which
        ' Charge_MinMax ensures by sizing the arrays to 40 first. The SondeAvg and SondeJour
        ' values written here are replaced when CalcAvg reallocates those arrays straight
        ' afterwards.
        SondeMin(i).ValSonde = Value
        SondeMin(i).Tstamp = Db.DataRecord.packedTime
        SondeMin(i).RecDate = Db.TimestampToDate(SondeMin(i).Tstamp)
		SondeMin(i).RecDateTZ = Db.TimestampToLocalDate(SondeMin(i).Tstamp)
        SondeMax(i).ValSonde = Value
		SondeMax(i).Tstamp = Db.DataRecord.packedTime
        SondeMax(i).RecDate = Db.TimestampToDate(SondeMax(i).Tstamp)
		SondeMax(i).RecDateTZ = Db.TimestampToLocalDate(SondeMax(i).Tstamp)
        SondeAvg(i).ValSonde = Value
        SondeJour(i).ValSonde = Value

    End Function

	'***************************************************************************************
	'Trai MinMax 
	'***************************************************************************************
    Public Function traite_Sonde(ByVal Value As Single, ByVal i As Integer) As Boolean
		' A Tstamp of 0 marks a slot not filled since its array was reallocated. Seeding the
		' minimum here stops the zero left by ReDim from standing as the day's low. Example: a
		' zeroed slot receives 12.5, so the minimum is seeded to 12.5, the test below rewrites it
		' with the same time, and 12.5 >= 0 lifts the maximum to 12.5.
		If SondeMin(i).Tstamp = 0 Then
			SondeMin(i).ValSonde = Value
			SondeMin(i).Tstamp = Db.DataRecord.packedTime
			SondeMin(i).RecDate = Db.TimestampToDate(SondeMin(i).Tstamp)
			SondeMin(i).RecDateTZ = Db.TimestampToLocalDate(SondeMin(i).Tstamp)
		End If
        'traite Min
        If Value <= SondeMin(i).ValSonde Then
            SondeMin(i).ValSonde = Value
			SondeMin(i).Tstamp = Db.DataRecord.packedTime
            SondeMin(i).RecDate = Db.TimestampToDate(SondeMin(i).Tstamp)
			SondeMin(i).RecDateTZ = Db.TimestampToLocalDate(SondeMin(i).Tstamp)
        End If
        'traite Max
        If Value >= SondeMax(i).ValSonde Then
            SondeMax(i).ValSonde = Value
			SondeMax(i).Tstamp = Db.DataRecord.packedTime
            SondeMax(i).RecDate = Db.TimestampToDate(SondeMax(i).Tstamp)
			SondeMax(i).RecDateTZ = Db.TimestampToLocalDate(SondeMax(i).Tstamp)
        End If
        ' These two assignments last only until CalcAvg reallocates SondeAvg and SondeJour and
        ' fills them from SQL.
        SondeAvg(i).ValSonde = Value
        SondeJour(i).ValSonde = Value
    End Function
	''' <summary>
	''' Reloads the extremes stored in the newest minimaxi row into SondeMin and SondeMax, then
	''' calls Get_MinMax to set CurrentRecord. Slots 1-13 and 26 get both ends, while slots 14-17
	''' get only a maximum. Errors are logged and the method still returns True; only a closed
	''' connection or a failed Get_MinMax gives False.
	''' </summary>
	Public Function recup_minmax() As Boolean
		Dim req As String
		Try
		If Db._connection.State = ConnectionState.Closed Then Return False
		' Columns are fetched by name below, so their order in this list matters only for "order
		' by 1", which sorts on tstamp. With limit 1, only the newest row is returned.
		req = "select tstamp,recdateutc,recdatetz , t_in_mini,TStamp_t_in_mini  ,recdate_t_in_mini ,recdateTZ_t_in_mini," _
		 & "t_in_maxi,TStamp_t_in_maxi,recdate_t_in_maxi  ,recdateTZ_t_in_maxi ,t_out_mini ,TStamp_t_out_mini ," _
		 & "recdate_t_out_mini ,recdateTZ_t_out_mini ,t_out_maxi ,TStamp_t_out_maxi ,recdate_t_out_maxi," _
		 & "recdateTZ_t_out_maxi,h_in_mini ,TStamp_h_in_mini,recdate_h_in_mini,recdateTZ_h_in_mini," _
		 & "h_in_maxi ,TStamp_h_in_maxi ,recdate_h_in_maxi ,recdateTZ_h_in_maxi,h_out_mini ,TStamp_h_out_mini," _
		 & "recdate_h_out_mini ,recdateTZ_h_out_mini,h_out_maxi ,TStamp_h_out_maxi,recdate_h_out_maxi ,recdateTZ_h_out_maxi ," _
		 & "chill_mini,TStamp_chill_mini ,recdate_chill_mini ,recdateTZ_chill_mini,chill_maxi,TStamp_chill_maxi ," _
		 & "recdate_chill_maxi,recdateTZ_chill_maxi,dew_mini,TStamp_dew_mini ,recdate_dew_mini ,recdateTZ_dew_mini," _
		 & "dew_maxi,TStamp_dew_maxi,recdate_dew_maxi,recdateTZ_dew_maxi,bar_mini,TStamp_bar_mini," _
		 & "recdate_bar_mini,recdateTZ_bar_mini,bar_maxi,TStamp_bar_maxi,recdate_bar_maxi,recdateTZ_bar_maxi," _
		 & "soil1temperature_mini,TStamp_soil1temperature_mini,recdate_soil1temperature_mini,recdateTZ_soil1temperature_mini," _
		 & "soil1temperature_maxi,TStamp_soil1temperature_maxi,recdate_soil1temperature_maxi,recdateTZ_soil1temperature_maxi," _
		 & "soil2temperature_mini,TStamp_soil2temperature_mini,recdate_soil2temperature_mini,recdateTZ_soil2temperature_mini," _
		 & "soil2temperature_maxi,TStamp_soil2temperature_maxi,recdate_soil2temperature_maxi,recdateTZ_soil2temperature_maxi," _
		 & "soil3temperature_mini,TStamp_soil3temperature_mini,recdate_soil3temperature_mini,recdateTZ_soil3temperature_mini," _
		 & "soil3temperature_maxi,TStamp_soil3temperature_maxi,recdate_soil3temperature_maxi,recdateTZ_soil3temperature_maxi," _
		 & "soil1moisture_mini,TStamp_soil1moisture_mini,recdate_soil1moisture_mini,recdateTZ_soil1moisture_mini,soil1moisture_maxi," _
		 & "TStamp_soil1moisture_maxi,recdate_soil1moisture_maxi,recdateTZ_soil1moisture_maxi,soil2moisture_mini," _
		 & "TStamp_soil2moisture_mini,recdate_soil2moisture_mini,recdateTZ_soil2moisture_mini,soil2moisture_maxi," _
		 & "TStamp_soil2moisture_maxi,recdate_soil2moisture_maxi,recdateTZ_soil2moisture_maxi,soil3moisture_mini," _
		 & "TStamp_soil3moisture_mini,recdate_soil3moisture_mini,recdateTZ_soil3moisture_mini,soil3moisture_maxi," _
		 & "TStamp_soil3moisture_maxi,recdate_soil3moisture_maxi,recdateTZ_soil3moisture_maxi,vent_maxi,TStamp_vent_maxi ," _
		 & "recdate_vent_maxi,recdateTZ_vent_maxi,Gust_maxi,TStamp_Gust_maxi,recdate_Gust_maxi,recdateTZ_Gust_maxi," _
		 & "UV_maxi,TStamp_UV_maxi,recdate_UV_maxi,recdateTZ_UV_maxi,SolarRad_maxi,TStamp_SolarRad_maxi," _
		 & "recdate_SolarRad_maxi,recdateTZ_SolarRad_maxi,Rain_jour ," _
		 & "t_in_moy,t_out_moy,h_in_moy,h_out_moy,chill_moy,dew_moy,bar_moy,vent_moy,gust_moy," _
		 & "heat_mini,TStamp_heat_mini,recdate_heat_mini,recdateTZ_heat_mini," _
		 & "heat_maxi,TStamp_heat_maxi,recdate_heat_maxi,recdateTZ_heat_maxi," _
		 & "UV_Dose_jour,SolarRad_Jour,ET_jour,WindRun_Jour,DegDayHeat_Jour,DegDayCool_Jour" _
		 & " from minimaxi" & Db.I_table & " order by 1 desc limit 1"
		If Db._connection.State = ConnectionState.Closed Then Return False
		cmd = New OdbcCommand(req, Db._connection)
		Reader = cmd.ExecuteReader()
		' Reallocation happens only after the query has run. Every slot from 0 to 30 restarts at
		' zero, so a column that fails to load leaves its own slot and every slot read after it at
		' zero.
		ReDim Sonde(30)
		ReDim SondeMin(30)
		ReDim SondeMax(30)
		ReDim SondeJour(30)
		ReDim SondeAvg(30)
		Try
			' The result of Read is not checked. On an empty table, the first column access
			' throws, the inner Catch closes the reader, and all slots stay zero. A NULL column
			' makes CSng or CULng throw in the same way, which stops the load at that point.
			Reader.Read()
			SondeMin(1).ValSonde = CSng(Reader("t_in_mini"))
			SondeMin(1).RecDate = CULng(Reader("RecDate_t_in_mini"))
			SondeMin(1).RecDateTZ = CULng(Reader("RecDatetz_t_in_mini"))
			SondeMin(1).Tstamp = CULng(Reader("tstamp_t_in_mini"))
			SondeMax(1).ValSonde = CSng(Reader("t_in_maxi"))
			SondeMax(1).RecDate = CULng(Reader("RecDate_t_in_maxi"))
			SondeMax(1).RecDateTZ = CULng(Reader("RecDatetz_t_in_maxi"))
			SondeMax(1).Tstamp = CULng(Reader("tstamp_t_in_maxi"))

			SondeMin(2).ValSonde = CSng(Reader("t_out_mini"))
			SondeMin(2).RecDate = CULng(Reader("RecDate_t_out_mini"))
			SondeMin(2).RecDateTZ = CULng(Reader("RecDatetz_t_out_mini"))
			SondeMin(2).Tstamp = CULng(Reader("tstamp_t_out_mini"))
			SondeMax(2).ValSonde = CSng(Reader("t_out_maxi"))
			SondeMax(2).RecDate = CULng(Reader("RecDate_t_out_maxi"))
			SondeMax(2).RecDateTZ = CULng(Reader("RecDatetz_t_out_maxi"))
			SondeMax(2).Tstamp = CULng(Reader("tstamp_t_out_maxi"))

			SondeMin(3).ValSonde = CSng(Reader("h_in_mini"))
			SondeMin(3).RecDate = CULng(Reader("RecDate_h_in_mini"))
			SondeMin(3).RecDateTZ = CULng(Reader("RecDatetz_h_in_mini"))
			SondeMin(3).Tstamp = CULng(Reader("tstamp_h_in_mini"))
			SondeMax(3).ValSonde = CSng(Reader("h_in_maxi"))
			SondeMax(3).RecDate = CULng(Reader("RecDate_h_in_maxi"))
			SondeMax(3).RecDateTZ = CULng(Reader("RecDatetz_h_in_maxi"))
			SondeMax(3).Tstamp = CULng(Reader("tstamp_h_in_maxi"))

			SondeMin(4).ValSonde = CSng(Reader("h_out_mini"))
			SondeMin(4).RecDate = CULng(Reader("RecDate_h_out_mini"))
			SondeMin(4).RecDateTZ = CULng(Reader("RecDatetz_h_out_mini"))
			SondeMin(4).Tstamp = CULng(Reader("tstamp_h_out_mini"))
			SondeMax(4).ValSonde = CSng(Reader("h_out_maxi"))
			SondeMax(4).RecDate = CULng(Reader("RecDate_h_out_maxi"))
			SondeMax(4).RecDateTZ = CULng(Reader("RecDatetz_h_out_maxi"))
			SondeMax(4).Tstamp = CULng(Reader("tstamp_h_out_maxi"))

			SondeMin(5).ValSonde = CSng(Reader("chill_mini"))
			SondeMin(5).RecDate = CULng(Reader("RecDate_chill_mini"))
			SondeMin(5).RecDateTZ = CULng(Reader("RecDatetz_chill_mini"))
			SondeMin(5).Tstamp = CULng(Reader("tstamp_chill_mini"))
			SondeMax(5).ValSonde = CSng(Reader("chill_maxi"))
			SondeMax(5).RecDate = CULng(Reader("RecDate_chill_maxi"))
			SondeMax(5).RecDateTZ = CULng(Reader("RecDatetz_chill_maxi"))
			SondeMax(5).Tstamp = CULng(Reader("tstamp_chill_maxi"))

			SondeMin(6).ValSonde = CSng(Reader("dew_mini"))
			SondeMin(6).RecDate = CULng(Reader("RecDate_dew_mini"))
			SondeMin(6).RecDateTZ = CULng(Reader("RecDatetz_dew_mini"))
			SondeMin(6).Tstamp = CULng(Reader("tstamp_dew_mini"))
			SondeMax(6).ValSonde = CSng(Reader("dew_maxi"))
			SondeMax(6).RecDate = CULng(Reader("RecDate_dew_maxi"))
			SondeMax(6).RecDateTZ = CULng(Reader("RecDatetz_dew_maxi"))
			SondeMax(6).Tstamp = CULng(Reader("tstamp_dew_maxi"))

			SondeMin(7).ValSonde = CSng(Reader("bar_mini"))
			SondeMin(7).RecDate = CULng(Reader("RecDate_bar_mini"))
			SondeMin(7).RecDateTZ = CULng(Reader("RecDatetz_bar_mini"))
			SondeMin(7).Tstamp = CULng(Reader("tstamp_bar_mini"))
			SondeMax(7).ValSonde = CSng(Reader("bar_maxi"))
			SondeMax(7).RecDate = CULng(Reader("RecDate_bar_maxi"))
			SondeMax(7).RecDateTZ = CULng(Reader("RecDatetz_bar_maxi"))
			SondeMax(7).Tstamp = CULng(Reader("tstamp_bar_maxi"))

			SondeMin(8).ValSonde = CSng(Reader("soil1temperature_mini"))
			SondeMin(8).RecDate = CULng(Reader("RecDate_soil1temperature_mini"))
			SondeMin(8).RecDateTZ = CULng(Reader("RecDatetz_soil1temperature_mini"))
			SondeMin(8).Tstamp = CULng(Reader("tstamp_soil1temperature_mini"))
			SondeMax(8).ValSonde = CSng(Reader("soil1temperature_maxi"))
			SondeMax(8).RecDate = CULng(Reader("RecDate_soil1temperature_maxi"))
			SondeMax(8).RecDateTZ = CULng(Reader("RecDatetz_soil1temperature_maxi"))
			SondeMax(8).Tstamp = CULng(Reader("tstamp_soil1temperature_maxi"))

			SondeMin(9).ValSonde = CSng(Reader("soil2temperature_mini"))
			SondeMin(9).RecDate = CULng(Reader("RecDate_soil2temperature_mini"))
			SondeMin(9).RecDateTZ = CULng(Reader("RecDatetz_soil2temperature_mini"))
			SondeMin(9).Tstamp = CULng(Reader("tstamp_soil2temperature_mini"))
			SondeMax(9).ValSonde = CSng(Reader("soil2temperature_maxi"))
			SondeMax(9).RecDate = CULng(Reader("RecDate_soil2temperature_maxi"))
			SondeMax(9).RecDateTZ = CULng(Reader("RecDatetz_soil2temperature_maxi"))
			SondeMax(9).Tstamp = CULng(Reader("tstamp_soil2temperature_maxi"))

			SondeMin(10).ValSonde = CSng(Reader("soil3temperature_mini"))
			SondeMin(10).RecDate = CULng(Reader("RecDate_soil3temperature_mini"))
			SondeMin(10).RecDateTZ = CULng(Reader("RecDatetz_soil3temperature_mini"))
			SondeMin(10).Tstamp = CULng(Reader("tstamp_soil3temperature_mini"))
			SondeMax(10).ValSonde = CSng(Reader("soil3temperature_maxi"))
			SondeMax(10).RecDate = CULng(Reader("RecDate_soil3temperature_maxi"))
			SondeMax(10).RecDateTZ = CULng(Reader("RecDatetz_soil3temperature_maxi"))
			SondeMax(10).Tstamp = CULng(Reader("tstamp_soil3temperature_maxi"))

			SondeMin(11).ValSonde = CSng(Reader("soil1moisture_mini"))
			SondeMin(11).RecDate = CULng(Reader("RecDate_soil1moisture_mini"))
			SondeMin(11).RecDateTZ = CULng(Reader("RecDatetz_soil1moisture_mini"))
			SondeMin(11).Tstamp = CULng(Reader("tstamp_soil1moisture_mini"))
			SondeMax(11).ValSonde = CSng(Reader("soil1moisture_maxi"))
			SondeMax(11).RecDate = CULng(Reader("RecDate_soil1moisture_maxi"))
			SondeMax(11).RecDateTZ = CULng(Reader("RecDatetz_soil1moisture_maxi"))
			SondeMax(11).Tstamp = CULng(Reader("tstamp_soil1moisture_maxi"))

			SondeMin(12).ValSonde = CSng(Reader("soil2moisture_mini"))
			SondeMin(12).RecDate = CULng(Reader("RecDate_soil2moisture_mini"))
			SondeMin(12).RecDateTZ = CULng(Reader("RecDatetz_soil2moisture_mini"))
			SondeMin(12).Tstamp = CULng(Reader("tstamp_soil2moisture_mini"))
			SondeMax(12).ValSonde = CSng(Reader("soil2moisture_maxi"))
			SondeMax(12).RecDate = CULng(Reader("RecDate_soil2moisture_maxi"))
			SondeMax(12).RecDateTZ = CULng(Reader("RecDatetz_soil2moisture_maxi"))
			SondeMax(12).Tstamp = CULng(Reader("tstamp_soil2moisture_maxi"))

			SondeMin(13).ValSonde = CSng(Reader("soil3moisture_mini"))
			SondeMin(13).RecDate = CULng(Reader("RecDate_soil3moisture_mini"))
			SondeMin(13).RecDateTZ = CULng(Reader("RecDatetz_soil3moisture_mini"))
			SondeMin(13).Tstamp = CULng(Reader("tstamp_soil3moisture_mini"))
			SondeMax(13).ValSonde = CSng(Reader("soil3moisture_maxi"))
			SondeMax(13).RecDate = CULng(Reader("RecDate_soil3moisture_maxi"))
			SondeMax(13).RecDateTZ = CULng(Reader("RecDatetz_soil3moisture_maxi"))
			SondeMax(13).Tstamp = CULng(Reader("tstamp_soil3moisture_maxi"))

			' Wind, gust, UV and solar keep only a high, so their SondeMin entries stay at the
			' zero set by ReDim.
			SondeMax(14).ValSonde = CSng(Reader("vent_maxi"))
			SondeMax(14).RecDate = CULng(Reader("RecDate_vent_maxi"))
			SondeMax(14).RecDateTZ = CULng(Reader("RecDatetz_vent_maxi"))
			SondeMax(14).Tstamp = CULng(Reader("tstamp_vent_maxi"))

			SondeMax(15).ValSonde = CSng(Reader("gust_maxi"))
			SondeMax(15).RecDate = CULng(Reader("RecDate_gust_maxi"))
			SondeMax(15).RecDateTZ = CULng(Reader("RecDatetz_gust_maxi"))
			SondeMax(15).Tstamp = CULng(Reader("tstamp_gust_maxi"))

			SondeMax(16).ValSonde = CSng(Reader("uv_maxi"))
			SondeMax(16).RecDate = CULng(Reader("RecDate_uv_maxi"))
			SondeMax(16).RecDateTZ = CULng(Reader("RecDatetz_uv_maxi"))
			SondeMax(16).Tstamp = CULng(Reader("tstamp_uv_maxi"))

			SondeMax(17).ValSonde = CSng(Reader("solarrad_maxi"))
			SondeMax(17).RecDate = CULng(Reader("RecDate_solarrad_maxi"))
			SondeMax(17).RecDateTZ = CULng(Reader("RecDatetz_solarrad_maxi"))
			SondeMax(17).Tstamp = CULng(Reader("tstamp_solarrad_maxi"))

			' Heat index uses slot 26 here, in Charge_MinMax and in UpdateMinMax, so all three
			' must change together.
			SondeMin(26).ValSonde = CSng(Reader("heat_mini"))
			SondeMin(26).RecDate = CULng(Reader("RecDate_heat_mini"))
			SondeMin(26).RecDateTZ = CULng(Reader("RecDatetz_heat_mini"))
			SondeMin(26).Tstamp = CULng(Reader("tstamp_heat_mini"))
			SondeMax(26).ValSonde = CSng(Reader("heat_maxi"))
			SondeMax(26).RecDate = CULng(Reader("RecDate_heat_maxi"))
			SondeMax(26).RecDateTZ = CULng(Reader("RecDatetz_heat_maxi"))
			SondeMax(26).Tstamp = CULng(Reader("tstamp_heat_maxi"))

			Reader.Close()
		Catch ex As Exception
			' The reader is closed on both paths so that the shared Reader is not still open when
			' Get_MinMax runs its own query.
			Reader.Close()
		End Try

		' CurrentRecord is not taken from the row read above. Get_MinMax chooses the row with the
		' highest TStamp at or above CurrentRecord.Tstamp, which is the newest row while
		' CurrentRecord is still zero.
		If Not Get_MinMax() Then
			Return False
		End If

	Catch ex As Exception
		' Logged only; control then reaches Return True.
		Db.Log("recup_minmax" & vbCr & ex.ToString & vbCr)
	End Try
		Return True
    End Function

    ''' <summary>
    ''' Folds the current Db.DataRecord into the day's figures and saves them. If the incoming
    ''' record belongs to a later day, a new minimaxi row is started; otherwise the reading updates
    ''' the stored extremes. CalcAvg and UpdateMinMax run on every call, even if the block above
    ''' threw, because its Catch is empty.
    ''' </summary>
    Public Function Charge_MinMax() As Boolean
        Dim Jx As String

        If Db._connection.State = ConnectionState.Closed Then Return False
        '*********************************************************
        'On charge 
        '********************************************************
		If CurrentRecord.RecDateTZ = 0 Then
			' Eight spaces sort below any digit string, so when there is no current row the < test
			' below is true and a new row is created.
			Jx = "        "

		Else
			' Assumes RecDateTZ prints with at least eight digits. A shorter nonzero value makes
			' Substring throw here, outside the Try, so the whole method throws.
			Jx = CurrentRecord.RecDateTZ.ToString.Substring(0, 8)
		End If
		Try
			' Same day: the arrays grow to 40 while keeping their contents, so slots filled by
			' recup_minmax or by earlier calls survive.
			If Jx = Db.DataRecord.recdateTZ.ToString.Substring(0, 8) Then
				ReDim Preserve Sonde(40)
				ReDim Preserve SondeMin(40)
				ReDim Preserve SondeMax(40)
				ReDim Preserve SondeJour(40)
				ReDim Preserve SondeAvg(40)
			End If
			' Comparing equal-length digit strings follows numeric order, so this is true only
			' when the incoming record's day is later. A record from an earlier day falls into the
			' Else branch and is merged into the current row.
			If Jx < Db.DataRecord.recdateTZ.ToString.Substring(0, 8) Then
				ReDim Sonde(40)
				ReDim SondeMin(40)
				ReDim SondeMax(40)
				ReDim SondeJour(40)
				ReDim SondeAvg(40)
				' The new row is keyed by the incoming record's own packedTime. CalcAvg sums from
				' this time onward, and UpdateMinMax targets it.
				CurrentRecord.Tstamp = Db.DataRecord.packedTime
				CurrentRecord.RecDate = Db.TimestampToDate(CurrentRecord.Tstamp)
				CurrentRecord.RecDateTZ = Db.TimestampToLocalDate(CurrentRecord.Tstamp)
				' The result is not checked. If the insert fails and no row has this tstamp, the
				' later UPDATE changes nothing.
				InsertMinMax()

				Init_Sonde(Db.DataRecord.insideTemp, 1)
				Init_Sonde(Db.DataRecord.outsideTemp, 2)
				Init_Sonde(Db.DataRecord.insideHum, 3)
				Init_Sonde(Db.DataRecord.outsideHum, 4)
				Init_Sonde(Db.DataRecord.windchill, 5)
				Init_Sonde(Db.DataRecord.prose, 6)
				Init_Sonde(Db.DataRecord.sealevelpressure, 7)
				Init_Sonde(Db.DataRecord.soil1temperature, 8)
				Init_Sonde(Db.DataRecord.soil1moisture, 11)
				Init_Sonde(Db.DataRecord.soil2temperature, 9)
				Init_Sonde(Db.DataRecord.soil2moisture, 12)
				Init_Sonde(Db.DataRecord.soil3temperature, 10)
				Init_Sonde(Db.DataRecord.soil3moisture, 13)
				Init_Sonde(Db.DataRecord.windSpeed, 14)
				Init_Sonde(Db.DataRecord.hiWindSpeed, 15)
				Init_Sonde(Db.DataRecord.hiUV, 16)
				Init_Sonde(Db.DataRecord.hisolarRad, 17)
				' Slot 18 is passed twice, first with solarRad and then with rain. Init_Sonde
				' overwrites both ends each time, so the slot is left holding rain.
				Init_Sonde(Db.DataRecord.solarRad, 18)
				Init_Sonde(Db.DataRecord.rain, 18)
				Init_Sonde(Db.DataRecord.UV, 19)
				Init_Sonde(Db.DataRecord.ET, 20)
				Init_Sonde(Db.DataRecord.hiUV, 21)
				Init_Sonde(Db.DataRecord.degdaysheating, 22)
				Init_Sonde(Db.DataRecord.degdayscooling, 23)
				Init_Sonde(Db.DataRecord.windrun, 24)
				Init_Sonde(Db.DataRecord.outheatindex, 26)
				Init_Sonde(Db.DataRecord.hiTHSW, 27)
				Init_Sonde(Db.DataRecord.lowTHSW, 28)
				Init_Sonde(Db.DataRecord.hiTHW, 29)
				Init_Sonde(Db.DataRecord.lowTHW, 30)

			Else
				'*************************************************************************************
				'Trai MinMax 
				'*************************************************************************************
				traite_Sonde(Db.DataRecord.insideTemp, 1)
				traite_Sonde(Db.DataRecord.outsideTemp, 2)
				traite_Sonde(Db.DataRecord.insideHum, 3)
				traite_Sonde(Db.DataRecord.outsideHum, 4)
				traite_Sonde(Db.DataRecord.windchill, 5)
				traite_Sonde(Db.DataRecord.prose, 6)
				traite_Sonde(Db.DataRecord.sealevelpressure, 7)
				traite_Sonde(Db.DataRecord.soil1temperature, 8)
				traite_Sonde(Db.DataRecord.soil1moisture, 11)
				traite_Sonde(Db.DataRecord.soil2temperature, 9)
				traite_Sonde(Db.DataRecord.soil2moisture, 12)
				traite_Sonde(Db.DataRecord.soil3temperature, 10)
				traite_Sonde(Db.DataRecord.soil3moisture, 13)
				traite_Sonde(Db.DataRecord.windSpeed, 14)
				traite_Sonde(Db.DataRecord.hiWindSpeed, 15)
				traite_Sonde(Db.DataRecord.hiUV, 16)
				traite_Sonde(Db.DataRecord.hisolarRad, 17)
				traite_Sonde(Db.DataRecord.solarRad, 18)
				traite_Sonde(Db.DataRecord.rain, 18)
				traite_Sonde(Db.DataRecord.UV, 19)
				traite_Sonde(Db.DataRecord.ET, 20)
				traite_Sonde(Db.DataRecord.hiUV, 21)

				' The traite_Sonde calls use the daily degree-day fields at slots 23 and 24, and
				' windrun at 25. The Init_Sonde list above uses degdaysheating, degdayscooling and
				' windrun at slots 22, 23 and 24.
				traite_Sonde(Db.DataRecord.degdaysheatingdaily, 23)
				traite_Sonde(Db.DataRecord.degdayscoolingdaily, 24)
				traite_Sonde(Db.DataRecord.windrun, 25)
				traite_Sonde(Db.DataRecord.outheatindex, 26)
				traite_Sonde(Db.DataRecord.hiTHSW, 27)
				traite_Sonde(Db.DataRecord.lowTHSW, 28)
				traite_Sonde(Db.DataRecord.hiTHW, 29)
				traite_Sonde(Db.DataRecord.lowTHW, 30)

			End If

		Catch ex As Exception

		End Try
		' Order matters: CalcAvg fills SondeAvg and SondeJour before UpdateMinMax writes them out
		' together with the extremes.
		If Not CalcAvg() Then Return False
		If Not UpdateMinMax() Then Return False
		Return True
    End Function
    ''' <summary>
    ''' Creates the minimaxi row for CurrentRecord holding only its timestamp and two dates;
    ''' UpdateMinMax fills the other columns later. On an ODBC error it logs every driver error,
    ''' reopens the connection if needed, deletes any row with the same Tstamp and inserts again. In
    ''' that case an existing row for that moment is replaced by an empty one.
    ''' </summary>
    Private Function InsertMinMax() As Boolean
        Dim reqy As String
        If Db._connection.State = ConnectionState.Closed Then Return False

        ' Only drivers whose name starts with "My" get a USE statement selecting I_db
        ' first. A I_drv shorter than two characters throws at Substring.
        If Db.I_drv.Substring(0, 2) = "My" Then
            reqy = " USE " & Db.I_db
            cmd = New OdbcCommand(reqy, Db._connection)
            cmd.ExecuteNonQuery()
        End If

		 Dim reqq As String
		' The three values are concatenated as plain integers. Tstamp is the key that UpdateMinMax
		' and Get_MinMax look up.
		reqq = "INSERT INTO  MiniMaxi" & Db.I_table & " (Tstamp,recdateUTC,recdateTZ ) VALUES (" _
		& CurrentRecord.Tstamp & "," & CurrentRecord.RecDate.ToString & "," & CurrentRecord.RecDateTZ.ToString & "); "
		Try
			cmd = New OdbcCommand(reqq, Db._connection)
			cmd.ExecuteNonQuery()
        Catch ex1 As OdbcException
            Dim sb As New StringBuilder
            ' Writes one block per driver error, numbered from 0, so the log keeps the message,
            ' SQLState, source and native code of each.
            For i As Integer = 0 To ex1.Errors.Count - 1
                sb.Append("Index #" & i.ToString() & vbCrLf & _
                "Message: " & ex1.Errors(i).Message & vbCrLf & _
                "SQLState: " & ex1.Errors(i).SQLState & vbCrLf & _
                "Source: " & ex1.Errors(i).Source & vbCrLf & _
                "NativeError: " & ex1.Errors(i).NativeError & vbCrLf)
            Next
            Db.Log("Erreur SQL : minimaxi" & Db.I_table & sb.ToString())
            Try
				If Not Db._connection.State = ConnectionState.Open Then
					Call Db.Connexion_DB()
				End If
				Dim reqy1 As String
                ' If a row with this Tstamp already exists, deleting it lets the retried INSERT
                ' succeed, at the cost of that row's stored values.
                reqy1 = "DELETE FROM MiniMaxi" & Db.I_table & " WHERE Tstamp = " & CurrentRecord.Tstamp & " ;"
                cmd = New OdbcCommand(reqy1, Db._connection)
                cmd.ExecuteNonQuery()
                cmd = New OdbcCommand(reqq, Db._connection)
                cmd.ExecuteNonQuery()
            Catch
                ' Both paths return False. Only a closed connection adds a log line, and that line
                ' includes the original ODBC exception.
                If Db._connection.State = ConnectionState.Closed Then
                    Db.Log(vbCr & "Pas de connexion DB " & CurrentRecord.RecDateTZ.ToString & "  err" & vbCr & reqq & vbCr & ex1.ToString)
                    Return False
                End If
                Return False
            End Try
        Catch ex As Exception
            Db.Log(vbCr & "Erreur minimaxi " & CurrentRecord.RecDateTZ.ToString & "  err" & vbCr & reqq & vbCr & ex.ToString)
            Return False
		End Try

		Return True
    End Function
    ''' <summary>
    ''' Writes every slot into the minimaxi row whose tstamp equals CurrentRecord.Tstamp. A failed
    ''' USE is ignored. If the UPDATE fails, the method logs and retries on an open connection. If
    ''' the retry also throws, it shows a message box, logs, sets Db.HS and returns False.
    ''' </summary>
    Private Function UpdateMinMax() As Boolean
        Dim reqx As String = ""
        Dim reqy As String
		If Db._connection.State = ConnectionState.Closed Then Return False
		Try
			Try
				If Db.I_drv.Substring(0, 2) = "My" Then
					reqy = " USE " & Db.I_db
					cmd = New OdbcCommand(reqy, Db._connection)
					cmd.ExecuteNonQuery()
				End If

			Catch ex1 As Exception
			End Try

			' Every value, including the ULong timestamps and dates, is formatted by
			' Db.FormatOneDecimal, while ET and the degree-day totals use Db.FormatFourDecimals.
			' Lows come from SondeMin and highs from SondeMax. The *_moy columns and SolarRad_Jour
			' come from SondeAvg, and the other *_Jour totals come from SondeJour.
			reqx = "UPDATE MiniMaxi" & Db.I_table & "  " _
			& "SET " _
			& "t_in_mini = " & Db.FormatOneDecimal(SondeMin(1).ValSonde) _
			& " ,TStamp_t_in_mini = " & Db.FormatOneDecimal(SondeMin(1).Tstamp) _
			& " ,recdate_t_in_mini = " & Db.FormatOneDecimal(SondeMin(1).RecDate) _
			& " ,recdateTZ_t_in_mini = " & Db.FormatOneDecimal(SondeMin(1).RecDateTZ) _
			& " ,t_in_maxi = " & Db.FormatOneDecimal(SondeMax(1).ValSonde) _
			& " ,TStamp_t_in_maxi = " & Db.FormatOneDecimal(SondeMax(1).Tstamp) _
			& " ,recdate_t_in_maxi = " & Db.FormatOneDecimal(SondeMax(1).RecDate) _
			& " ,recdateTZ_t_in_maxi = " & Db.FormatOneDecimal(SondeMax(1).RecDateTZ) _
			& " ,t_out_mini = " & Db.FormatOneDecimal(SondeMin(2).ValSonde) _
			& " ,TStamp_t_out_mini = " & Db.FormatOneDecimal(SondeMin(2).Tstamp) _
			& " ,recdate_t_out_mini = " & Db.FormatOneDecimal(SondeMin(2).RecDate) _
			& " ,recdateTZ_t_out_mini = " & Db.FormatOneDecimal(SondeMin(2).RecDateTZ) _
			& " ,t_out_maxi = " & Db.FormatOneDecimal(SondeMax(2).ValSonde) _
			& " ,TStamp_t_out_maxi = " & Db.FormatOneDecimal(SondeMax(2).Tstamp) _
			& " ,recdate_t_out_maxi = " & Db.FormatOneDecimal(SondeMax(2).RecDate) _
			& " ,recdateTZ_t_out_maxi = " & Db.FormatOneDecimal(SondeMax(2).RecDateTZ) _
			& " ,h_in_mini = " & Db.FormatOneDecimal(SondeMin(3).ValSonde) _
			& " ,TStamp_h_in_mini = " & Db.FormatOneDecimal(SondeMin(3).Tstamp) _
			& " ,recdate_h_in_mini = " & Db.FormatOneDecimal(SondeMin(3).RecDate) _
			& " ,recdateTZ_h_in_mini = " & Db.FormatOneDecimal(SondeMin(3).RecDateTZ) _
			& " ,h_in_maxi = " & Db.FormatOneDecimal(SondeMax(3).ValSonde) _
			& " ,TStamp_h_in_maxi = " & Db.FormatOneDecimal(SondeMax(3).Tstamp) _
			& " ,recdate_h_in_maxi = " & Db.FormatOneDecimal(SondeMax(3).RecDate) _
			& " ,recdateTZ_h_in_maxi = " & Db.FormatOneDecimal(SondeMax(3).RecDateTZ) _
			& " ,h_out_mini = " & Db.FormatOneDecimal(SondeMin(4).ValSonde) _
			& " ,TStamp_h_out_mini = " & Db.FormatOneDecimal(SondeMin(4).Tstamp) _
			& " ,recdate_h_out_mini = " & Db.FormatOneDecimal(SondeMin(4).RecDate) _
			& " ,recdateTZ_h_out_mini = " & Db.FormatOneDecimal(SondeMin(4).RecDateTZ) _
			& " ,h_out_maxi = " & Db.FormatOneDecimal(SondeMax(4).ValSonde) _
			& " ,TStamp_h_out_maxi = " & Db.FormatOneDecimal(SondeMax(4).Tstamp) _
			& " ,recdate_h_out_maxi = " & Db.FormatOneDecimal(SondeMax(4).RecDate) _
			& " ,recdateTZ_h_out_maxi = " & Db.FormatOneDecimal(SondeMax(4).RecDateTZ) _
			& " ,chill_mini = " & Db.FormatOneDecimal(SondeMin(5).ValSonde) _
			& " ,TStamp_chill_mini = " & Db.FormatOneDecimal(SondeMin(5).Tstamp) _
			& " ,recdate_chill_mini = " & Db.FormatOneDecimal(SondeMin(5).RecDate) _
			& " ,recdateTZ_chill_mini = " & Db.FormatOneDecimal(SondeMin(5).RecDateTZ) _
			& " ,chill_maxi = " & Db.FormatOneDecimal(SondeMax(5).ValSonde) _
			& " ,TStamp_chill_maxi = " & Db.FormatOneDecimal(SondeMax(5).Tstamp) _
			& " ,recdate_chill_maxi = " & Db.FormatOneDecimal(SondeMax(5).RecDate) _
			& " ,recdateTZ_chill_maxi = " & Db.FormatOneDecimal(SondeMax(5).RecDateTZ) _
			& " ,dew_mini = " & Db.FormatOneDecimal(SondeMin(6).ValSonde) _
			& " ,TStamp_dew_mini = " & Db.FormatOneDecimal(SondeMin(6).Tstamp) _
			& " ,recdate_dew_mini = " & Db.FormatOneDecimal(SondeMin(6).RecDate) _
			& " ,recdateTZ_dew_mini = " & Db.FormatOneDecimal(SondeMin(6).RecDateTZ) _
			& " ,dew_maxi = " & Db.FormatOneDecimal(SondeMax(6).ValSonde) _
			& " ,TStamp_dew_maxi = " & Db.FormatOneDecimal(SondeMax(6).Tstamp) _
			& " ,recdate_dew_maxi = " & Db.FormatOneDecimal(SondeMax(6).RecDate) _
			& " ,recdateTZ_dew_maxi = " & Db.FormatOneDecimal(SondeMax(6).RecDateTZ) _
			& " ,bar_mini = " & Db.FormatOneDecimal(SondeMin(7).ValSonde) _
			& " ,TStamp_bar_mini = " & Db.FormatOneDecimal(SondeMin(7).Tstamp) _
			& " ,recdate_bar_mini = " & Db.FormatOneDecimal(SondeMin(7).RecDate) _
			& " ,recdateTZ_bar_mini = " & Db.FormatOneDecimal(SondeMin(7).RecDateTZ) _
			& " ,bar_maxi = " & Db.FormatOneDecimal(SondeMax(7).ValSonde) _
			& " ,TStamp_bar_maxi = " & Db.FormatOneDecimal(SondeMax(7).Tstamp) _
			& " ,recdate_bar_maxi = " & Db.FormatOneDecimal(SondeMax(7).RecDate) _
			& " ,recdateTZ_bar_maxi = " & Db.FormatOneDecimal(SondeMax(7).RecDateTZ) _
			& " ,soil1temperature_mini = " & Db.FormatOneDecimal(SondeMin(8).ValSonde) _
			& " ,TStamp_soil1temperature_mini = " & Db.FormatOneDecimal(SondeMin(8).Tstamp) _
			& " ,recdate_soil1temperature_mini = " & Db.FormatOneDecimal(SondeMin(8).RecDate) _
			& " ,recdateTZ_soil1temperature_mini = " & Db.FormatOneDecimal(SondeMin(8).RecDateTZ) _
			& " ,soil1temperature_maxi = " & Db.FormatOneDecimal(SondeMax(8).ValSonde) _
			& " ,TStamp_soil1temperature_maxi = " & Db.FormatOneDecimal(SondeMax(8).Tstamp) _
			& " ,recdate_soil1temperature_maxi = " & Db.FormatOneDecimal(SondeMax(8).RecDate) _
			& " ,recdateTZ_soil1temperature_maxi = " & Db.FormatOneDecimal(SondeMax(8).RecDateTZ) _
			& " ,soil2temperature_mini = " & Db.FormatOneDecimal(SondeMin(9).ValSonde) _
			& " ,TStamp_soil2temperature_mini = " & Db.FormatOneDecimal(SondeMin(9).Tstamp) _
			& " ,recdate_soil2temperature_mini = " & Db.FormatOneDecimal(SondeMin(9).RecDate) _
			& " ,recdateTZ_soil2temperature_mini = " & Db.FormatOneDecimal(SondeMin(9).RecDateTZ) _
			& " ,soil2temperature_maxi = " & Db.FormatOneDecimal(SondeMax(9).ValSonde) _
			& " ,TStamp_soil2temperature_maxi = " & Db.FormatOneDecimal(SondeMax(9).Tstamp) _
			& " ,recdate_soil2temperature_maxi = " & Db.FormatOneDecimal(SondeMax(9).RecDate) _
			& " ,recdateTZ_soil2temperature_maxi = " & Db.FormatOneDecimal(SondeMax(9).RecDateTZ) _
			 & " ,soil3temperature_mini = " & Db.FormatOneDecimal(SondeMin(10).ValSonde) _
			& " ,TStamp_soil3temperature_mini = " & Db.FormatOneDecimal(SondeMin(10).Tstamp) _
			& " ,recdate_soil3temperature_mini = " & Db.FormatOneDecimal(SondeMin(10).RecDate) _
			& " ,recdateTZ_soil3temperature_mini = " & Db.FormatOneDecimal(SondeMin(10).RecDateTZ) _
			& " ,soil3temperature_maxi = " & Db.FormatOneDecimal(SondeMax(10).ValSonde) _
			& " ,TStamp_soil3temperature_maxi = " & Db.FormatOneDecimal(SondeMax(10).Tstamp) _
			& " ,recdate_soil3temperature_maxi = " & Db.FormatOneDecimal(SondeMax(10).RecDate) _
			& " ,recdateTZ_soil3temperature_maxi = " & Db.FormatOneDecimal(SondeMax(10).RecDateTZ) _
			& " ,soil1moisture_mini = " & Db.FormatOneDecimal(SondeMin(11).ValSonde) _
			& " ,TStamp_soil1moisture_mini = " & Db.FormatOneDecimal(SondeMin(11).Tstamp) _
			& " ,recdate_soil1moisture_mini = " & Db.FormatOneDecimal(SondeMin(11).RecDate) _
			& " ,recdateTZ_soil1moisture_mini = " & Db.FormatOneDecimal(SondeMin(11).RecDateTZ) _
			& " ,soil1moisture_maxi = " & Db.FormatOneDecimal(SondeMax(11).ValSonde) _
			& " ,TStamp_soil1moisture_maxi = " & Db.FormatOneDecimal(SondeMax(11).Tstamp) _
			& " ,recdate_soil1moisture_maxi = " & Db.FormatOneDecimal(SondeMax(11).RecDate) _
			& " ,recdateTZ_soil1moisture_maxi = " & Db.FormatOneDecimal(SondeMax(11).RecDateTZ) _
			& " ,soil2moisture_mini = " & Db.FormatOneDecimal(SondeMin(12).ValSonde) _
			& " ,TStamp_soil2moisture_mini = " & Db.FormatOneDecimal(SondeMin(12).Tstamp) _
			& " ,recdate_soil2moisture_mini = " & Db.FormatOneDecimal(SondeMin(12).RecDate) _
			& " ,recdateTZ_soil2moisture_mini = " & Db.FormatOneDecimal(SondeMin(12).RecDateTZ) _
			& " ,soil2moisture_maxi = " & Db.FormatOneDecimal(SondeMax(12).ValSonde) _
			& " ,TStamp_soil2moisture_maxi = " & Db.FormatOneDecimal(SondeMax(12).Tstamp) _
			& " ,recdate_soil2moisture_maxi = " & Db.FormatOneDecimal(SondeMax(12).RecDate) _
			& " ,recdateTZ_soil2moisture_maxi = " & Db.FormatOneDecimal(SondeMax(12).RecDateTZ) _
			& " ,soil3moisture_mini = " & Db.FormatOneDecimal(SondeMin(13).ValSonde) _
			& " ,TStamp_soil3moisture_mini = " & Db.FormatOneDecimal(SondeMin(13).Tstamp) _
			& " ,recdate_soil3moisture_mini = " & Db.FormatOneDecimal(SondeMin(13).RecDate) _
			& " ,recdateTZ_soil3moisture_mini = " & Db.FormatOneDecimal(SondeMin(13).RecDateTZ) _
			& " ,soil3moisture_maxi = " & Db.FormatOneDecimal(SondeMax(13).ValSonde) _
			& " ,TStamp_soil3moisture_maxi = " & Db.FormatOneDecimal(SondeMax(13).Tstamp) _
			& " ,recdate_soil3moisture_maxi = " & Db.FormatOneDecimal(SondeMax(13).RecDate) _
			& " ,recdateTZ_soil3moisture_maxi = " & Db.FormatOneDecimal(SondeMax(13).RecDateTZ) _
			 & " ,vent_maxi = " & Db.FormatOneDecimal(SondeMax(14).ValSonde) _
			& " ,TStamp_vent_maxi = " & Db.FormatOneDecimal(SondeMax(14).Tstamp) _
			& " ,recdate_vent_maxi = " & Db.FormatOneDecimal(SondeMax(14).RecDate) _
			& " ,recdateTZ_vent_maxi = " & Db.FormatOneDecimal(SondeMax(14).RecDateTZ) _
			& " ,Gust_maxi = " & Db.FormatOneDecimal(SondeMax(15).ValSonde) _
			& " ,TStamp_Gust_maxi = " & Db.FormatOneDecimal(SondeMax(15).Tstamp) _
			& " ,recdate_Gust_maxi = " & Db.FormatOneDecimal(SondeMax(15).RecDate) _
			& " ,recdateTZ_Gust_maxi = " & Db.FormatOneDecimal(SondeMax(15).RecDateTZ) _
			& " ,UV_maxi = " & Db.FormatOneDecimal(SondeMax(16).ValSonde) _
			& " ,TStamp_UV_maxi = " & Db.FormatOneDecimal(SondeMax(16).Tstamp) _
			& " ,recdate_UV_maxi = " & Db.FormatOneDecimal(SondeMax(16).RecDate) _
			& " ,recdateTZ_UV_maxi = " & Db.FormatOneDecimal(SondeMax(16).RecDateTZ) _
			& " ,SolarRad_maxi = " & Db.FormatOneDecimal(SondeMax(17).ValSonde) _
			& " ,TStamp_SolarRad_maxi = " & Db.FormatOneDecimal(SondeMax(17).Tstamp) _
			& " ,recdate_SolarRad_maxi = " & Db.FormatOneDecimal(SondeMax(17).RecDate) _
			& " ,recdateTZ_SolarRad_maxi = " & Db.FormatOneDecimal(SondeMax(17).RecDateTZ) _
			& " ,Rain_jour = " & Db.FormatOneDecimal(SondeJour(18).ValSonde) _
			& " ,t_in_moy = " & Db.FormatOneDecimal(SondeAvg(1).ValSonde) _
			& " ,t_out_moy = " & Db.FormatOneDecimal(SondeAvg(2).ValSonde) _
			& " ,h_in_moy = " & Db.FormatOneDecimal(SondeAvg(3).ValSonde) _
			& " ,h_out_moy = " & Db.FormatOneDecimal(SondeAvg(4).ValSonde) _
			& " ,chill_moy = " & Db.FormatOneDecimal(SondeAvg(5).ValSonde) _
			& " ,dew_moy = " & Db.FormatOneDecimal(SondeAvg(6).ValSonde) _
			& " ,bar_moy = " & Db.FormatOneDecimal(SondeAvg(7).ValSonde) _
			& " ,vent_moy = " & Db.FormatOneDecimal(SondeAvg(14).ValSonde) _
			& " ,gust_moy = " & Db.FormatOneDecimal(SondeAvg(15).ValSonde) _
			& " ,heat_mini = " & Db.FormatOneDecimal(SondeMin(26).ValSonde) _
			 & " ,TStamp_heat_mini = " & Db.FormatOneDecimal(SondeMin(26).Tstamp) _
			& " ,recdate_heat_mini = " & Db.FormatOneDecimal(SondeMin(26).RecDate) _
			& " ,recdateTZ_heat_mini = " & Db.FormatOneDecimal(SondeMin(26).RecDateTZ) _
			& " ,heat_maxi = " & Db.FormatOneDecimal(SondeMax(26).ValSonde) _
			& " ,TStamp_heat_maxi = " & Db.FormatOneDecimal(SondeMax(26).Tstamp) _
			& " ,recdate_heat_maxi = " & Db.FormatOneDecimal(SondeMax(26).RecDate) _
			& " ,recdateTZ_heat_maxi = " & Db.FormatOneDecimal(SondeMax(26).RecDateTZ) _
			& " ,hithsw = " & Db.FormatOneDecimal(SondeMax(27).ValSonde) _
			& " ,lowthsw = " & Db.FormatOneDecimal(SondeMin(28).ValSonde) _
			& " ,hithw = " & Db.FormatOneDecimal(SondeMax(29).ValSonde) _
			& " ,lowthw = " & Db.FormatOneDecimal(SondeMin(30).ValSonde) _
			& " ,UV_Dose_jour = " & Db.FormatOneDecimal(SondeJour(19).ValSonde) _
			& " ,SolarRad_Jour = " & Db.FormatOneDecimal(SondeAvg(17).ValSonde) _
			& " ,ET_jour = " & Db.FormatFourDecimals(SondeJour(20).ValSonde) _
			& " ,WindRun_Jour = " & Db.FormatOneDecimal(SondeJour(25).ValSonde) _
			& " ,DegDayHeat_Jour = " & Db.FormatFourDecimals(SondeJour(23).ValSonde) _
		 & " ,DegDayCool_Jour = " & Db.FormatFourDecimals(SondeJour(24).ValSonde) _
			& "  WHERE tstamp = " & CurrentRecord.Tstamp _
			& " ;"
			' If no row has this tstamp, zero rows change without an exception, so the method
			' still returns True.
			cmd = New OdbcCommand(reqx, Db._connection)
			cmd.ExecuteNonQuery()
			Return True
		Catch ex As Exception

			' An empty reqx means the exception came while building the statement, for example
			' from an array that was never allocated. No SQL ran, and the method reports True.
			If reqx = "" Then Return True


			Db.Log("Erreur  base de données *" & vbCr & reqx & vbCr & ex.ToString & vbCr & "perte d'accès à la base de données" & vbCr & "Tentative de reprise")
			If Db._connection.State = ConnectionState.Closed Then
				Return False
			End If
			Try
				' cmd still holds the failed UPDATE, so this runs it again. For drivers whose name
				' starts with "My", the database is then selected and the UPDATE is run once more.
				cmd.ExecuteNonQuery()
				If Db.I_drv.Substring(0, 2) = "My" Then
					reqy = " USE " & Db.I_db
					cmd = New OdbcCommand(reqy, Db._connection)
					cmd.ExecuteNonQuery()
					cmd = New OdbcCommand(reqx, Db._connection)
					cmd.ExecuteNonQuery()
				End If
			Catch ex2 As Exception
				' MsgBox blocks this thread until the user dismisses it, so the log line and Db.HS
				' below are written only afterwards.
				MsgBox("Erreur base de données  non récupérable TABLE MiniMaxi" & Db.I_table & vbCr & "perte d'accès à la base de données" & vbCr & "Arrêt de l'application", MsgBoxStyle.OkOnly, "Base de données")
				Db.Log("Erreur base de données  non récupérable TABLE MiniMaxi" & vbCr & reqx & vbCr & ex2.ToString & vbCr & "perte d'accès à la base de données" & vbCr & "Arrêt de l'application")
                '*****************************************************************************************
                'appel alert
                '*****************************************************************************************
                Db.HS = True

                Return False
			End Try

		End Try
    End Function

    ''' <summary>
    ''' Recomputes the day's averages and running totals from the archive table Db.I_table, over
    ''' rows whose TStamp is at or after CurrentRecord.Tstamp. The results go into freshly
    ''' reallocated SondeAvg and SondeJour. Each total adds the in-memory Db.DataRecord value on top
    ''' of the stored sum, while averages come from the table alone. Errors are logged and the
    ''' method still returns True.
    ''' </summary>
    Public Function CalcAvg() As Boolean
        ' Reallocation comes before the connection check, so even an early False leaves every slot
        ' at zero. It also drops the 31-40 range that Charge_MinMax had added.
        ReDim SondeJour(30)
        ReDim SondeAvg(30)
        Dim req As String = ""
        If Db._connection.State = ConnectionState.Closed Then Return False
        ' Values are read back by column position, so the order of this list matters. Columns 0
        ' and 11 both sum instantrain, 1-9 are averages, 10 sums windrun, 12-13 are degree days,
        ' 14 is the solar radiation average, 15 is evapotranspiration and 16 is UV index.
        req = "SELECT sum(instantrain), avg(indoortemperature),avg(outdoortemperature),avg(indoorhumidity),avg(outdoorhumidity)," _
                & "avg(windchill),avg(dewpoint),avg(sealevelpressure),avg(windspeed),avg(windgust), sum(windrun), sum(instantrain)," _
                & " sum(degdaysheating), sum(degdayscooling), avg(solarradiation), sum(evapotranspiration), sum(uvindex) FROM " & Db.I_table _
                & " WHERE TStamp >= " & CurrentRecord.Tstamp & " ;"

        Try
            cmd = New OdbcCommand(req, Db._connection)
            Reader = cmd.ExecuteReader()
            ' With no matching rows, SUM and AVG return NULL, CSng throws, and the Catch logs the
            ' error. Slots set before the failure keep their values and the rest stay zero.
            Reader.Read()
            SondeJour(18).ValSonde = CSng(Reader(0))
            SondeAvg(1).ValSonde = CSng(Reader(1))
            SondeAvg(2).ValSonde = CSng(Reader(2))
            SondeAvg(3).ValSonde = CSng(Reader(3))
            SondeAvg(4).ValSonde = CSng(Reader(4))

            SondeAvg(5).ValSonde = CSng(Reader(5))
            SondeAvg(6).ValSonde = CSng(Reader(6))
            SondeAvg(7).ValSonde = CSng(Reader(7))
            SondeAvg(14).ValSonde = CSng(Reader(8))
            SondeAvg(15).ValSonde = CSng(Reader(9))
            SondeJour(25).ValSonde = CSng(Reader(10)) + Db.DataRecord.windrun
            ' Overwrites the value set from column 0. Example: a stored rain sum of 2.4 plus a
            ' DataRecord.rain of 0.2 gives 2.6 for Rain_jour.
            SondeJour(18).ValSonde = CSng(Reader(11)) + Db.DataRecord.rain
            SondeJour(23).ValSonde = CSng(Reader(12)) + Db.DataRecord.degdaysheating
            SondeJour(24).ValSonde = CSng(Reader(13)) + Db.DataRecord.degdayscooling
            SondeAvg(17).ValSonde = CSng(Reader(14))
            SondeJour(20).ValSonde = CSng(Reader(15)) + Db.DataRecord.ET
            SondeJour(19).ValSonde = CSng(Reader(16)) + Db.DataRecord.UV

        Catch ex As Exception
            Db.Log("calc_avg" & ex.ToString)
        End Try
        ' Closes whatever reader the shared field holds. If ExecuteReader threw, this is the
        ' reader left over from an earlier query.
        If Not IsNothing(Reader) Then Reader.Close()

        Return True


    End Function

	''' <summary>
	''' Points CurrentRecord at the minimaxi row with the highest TStamp at or above its current
	''' Tstamp, which is the newest row when Tstamp is zero. When nothing matches, CurrentRecord is
	''' left unchanged and the method returns True. Any error closes the reader and returns False.
	''' </summary>
	Public Function Get_MinMax() As Boolean
		Dim req As String = ""
		If Db._connection.State = ConnectionState.Closed Then Return False
		req = "SELECT  tstamp,recdateutc,recdatetz FROM MiniMaxi" & Db.I_table & " WHERE TStamp >= " & CurrentRecord.Tstamp & " order by 1 desc;"

		Try
			cmd = New OdbcCommand(req, Db._connection)
			Reader = cmd.ExecuteReader()
			' HasRows is checked after Read, so an empty result closes the reader and returns
			' before any column is accessed.
			Reader.Read()
			If Not Reader.HasRows Then
				Reader.Close()
				Return True
			End If
			' Only the first row, the one with the largest TStamp, is used; Close discards the
			' rest of the ordered result.
			CurrentRecord.Tstamp = CULng(Reader(0))
			CurrentRecord.RecDate = CULng(Reader(1))
			CurrentRecord.RecDateTZ = CULng(Reader(2))
			Reader.Close()

		Catch ex As Exception
			If Not IsNothing(Reader) Then Reader.Close()
			Return False
		End Try

		Return True


	End Function


End Module
