' Imports monthly weather archive files named "YYYY-MM.wlk" into the database through DB.Db.
' Cherche_Fichier reads the last stored record, takes the files from that record's month onward in
' name order, copies each one to Module1.METEO_COPY and calls LitVP2 on the copy. LitVP2 reads the
' header with Lit_Header. Then, for each day that has records, it reads two 88-byte daily
' summaries (Lit_DailySummary1) and the day's 88-byte interval records (Lit_DATARECORD),
' converting units and passing each record to Calculs, which stores it only if it is newer than
' DB.Db.LastDBTstamp. F_S, binreader, headerblock, the summaries and DataRecord are shared fields,
' so these steps must run in this order, and Running is checked between them to stop the scan.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Data.SqlClient
Imports System.Globalization


Public Class VP2read

    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds; Cherche_Fichier uses it to
    ''' pause 100 ms when deleting the working copy throws.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    Public Structure TSDates
        Public TSEte As UInt32
        Public TSHiver As UInt32
    End Structure
    '################## DAILY SUMMARY types 1 & 2 (recettes VP2)

    Public Structure _DAILYSUMMARY1
        Public dataType As Byte
        Public reserved As Byte
        Public dataSpan As Short      '' not valid in EEPROM, but it is valid in live dat
        Public hiOutTemp As Single   '' not SHOWN ON CONSOLE, dividing by 10.0 ???
        Public lowOutTemp As Single  '' THE VALUES IN DAL DIFER
        Public hiInTemp As Single
        Public lowInTemp As Single
        Public avgOutTemp As Single   '' float in EEPROM, weird
        Public avgInTemp As Single   '' float in EEPROM, weird
        Public hiChill As Single
        Public lowChill As Single
        Public hiDew As Single
        Public lowDew As Single
        Public avgChill As Single   '' float in EEPROM, weird
        Public avgDew As Single   '' float in EEPROM, weird
        Public hiOutHum As Short
        Public lowOutHum As Short
        Public hiInHum As Short
        Public lowInHum As Short
        Public avgOutHum As Short
        '' and then, just IN the very unlikely case ...
        Public hiBar As Single   '' (float) inHg * 1000
        Public lowBar As Single   '' (float) inHg * 1000
        Public avgBar As Single   '' float/short in EEPROM, weird (float) inHg * 1000
        Public hiSpeed As Single     '' natively mph * 10, then converted by the logger !!
        Public avgSpeed As Single   '' natively mph * 10, then converted by the logger !!
        Public dailyWindRunTotal As Single
        Public hi10MinSpeed As Single        ' natively mph * 10, then converted by the logger !!
        Public dirHiSpeed As Byte
        Public hi10MinDir As Byte
        Public dailyRainTotal As Single   '' short in EEPROM
        Public hiRainRate As Single     '' short in EEPROM
        Public dailyUVDose As Short    '' natively in MED = 0.004307 W/m2
        Public hiUV As Byte
        ''' <summary>
        ''' Allocated with 29 slots (0..28), but the reader fills indexes 0..26 only, so the last
        ''' two stay zero.
        ''' </summary>
        Public timeValues() As Byte
    End Structure
    ''' <summary>
    ''' Filled from the day's second 88-byte block when its type byte is 3. The block is 14 header
    ''' bytes, 16 bytes of temperatures, 2 heat degree-day bytes, 6 wet-bulb bytes, 24 direction
    ''' bins, 15 time bytes, 2 cool degree-day bytes and 11 reserved bytes.
    ''' </summary>
    Public Structure _DAILYSUMMARY2
        Public dataType As Byte
        Public reserved As Byte
        Public todaysWeather As UInt16
        Public numWindPackets As Short
        Public hiSolar As Short
        Public dailySolarEnergy As Short   '' short in EEPROM
        Public minSunlight As Short
        Public dailyETTotal As Short
        Public hiHeat As Single
        Public lowHeat As Single
        Public avgHeat As Single   '' float in EEPROM, weird including 90 deg offset and F2C()
        Public hiTHSW As Single   '' hiTHSW - 90 and F2C();
        Public lowTHSW As Single   '' lowTHSW - 90 and F2C();
        Public hiTHW As Single   '' hiTHW - 90 and F2C();
        Public lowTHW As Single   '' lowTHW - 90 and F2C();
        Public integratedHeatDD65 As Single
        Public hiWetBulb As Single
        Public lowWetBulb As Single
        Public avgWetBulb As Single   '' float in EEPROM, weird
        Public dirBins() As Byte   '' times 16 for degrees
        Public timeValues() As Byte
        Public integratedCoolDD65 As Single
        Public Reserved2() As Byte
    End Structure '######################

    ''' <summary>
    ''' One 6-byte entry per day in the file header. TstampJour is not read from the file:
    ''' Lit_Header computes it as the Unix seconds of local midnight on that day.
    ''' </summary>
    Public Structure _DAYINDEX
        Public recordsInDay As UInt16
        Public startPos As Short
        Public reserved2 As UInt16
        Public TstampJour As UInt64
    End Structure

    Public Structure _HEADERBLOCK
        ''' <summary>
        ''' Lit_Header reads 16 characters here and then a 4-byte record count, so the day index
        ''' starts at byte 20 and ends at byte 212.
        ''' </summary>
        <VBFixedArray(15)> Public idCode() As Char
        Public totalRecords As Integer
        ''' <summary>
        ''' VBFixedArray(32) and the ReDim in Lit_Header give 33 entries, so dayIndex(jour + 1) stays
        ''' in range when jour is 31.
        ''' </summary>
        <VBFixedArray(32)> Public dayIndex() As _DAYINDEX
    End Structure


    Public Shared MaxTS As UInt64 = 0
    Public Shared Rain_3H As Double = 0.0
    ''' <summary>
    ''' Rebuilt for each day by Lit_DATARECORD; index 0 is never filled, and Calculs reads the
    ''' current record from it.
    ''' </summary>
    Public Shared DataRecord(0) As DB.Db._DATARECORD
    Public Shared LastNomFich As String
    Public Shared F_S As System.IO.FileStream
    Public Shared binreader As System.IO.BinaryReader
    Private Shared FirstTimestamp As UInt64
    ''' <summary>
    ''' The 33-slot arrays DayTimestamp and DayRecordsNr are declared here; the reading code uses
    ''' headerblock.dayIndex instead.
    ''' </summary>
    Private Shared DayTimestamp(32) As Int64
    Private Shared DayRecordsNr(32) As UInt16
    ''' <summary>
    ''' Lower bound for day timestamps in LitVP2; days whose header timestamp is earlier are skipped
    ''' without decoding.
    ''' </summary>
    Private Shared TStampDayInit As UInt64
    Private Shared LastDBAnnee As String
    Private Shared LastDBMois As String
    Private Shared LastDBJour As String
    Private Shared LastFileDate As Date
    Private Shared LastFileName As String
    Public Shared dailysummary1 As New _DAILYSUMMARY1
    Public Shared dailysummary2 As New _DAILYSUMMARY2
    Public Shared headerblock As New _HEADERBLOCK
    Private Shared Dayindex As New _DAYINDEX
    ''' <summary>
    ''' Direction byte of the record being decoded. It is kept here rather than in the record, and
    ''' Calculs converts it right after Lit_DATARECORD reads it.
    ''' </summary>
    Public Shared Winddir As Single
    Public Shared coeff As Single
    Private Shared currentDate As DateTime
    Private Shared localZone As TimeZone
    Private Shared currentOffset As TimeSpan
    Private Shared fuseau As Integer
    Public Shared timer2 As System.Timers.Timer
    Public Shared HivDate As Date
    Public Shared EteDate As Date
    Public Shared HivJour As Integer
    Public Shared EteJour As Integer
    Public Shared HivTS As UInt64
    Public Shared EteTS As UInt64
    Private Shared dst As Boolean
    Private Shared annees(2022, 1) As Int64
    Private Shared daylight As DaylightTime
    Public D_F As DateTime
    Public Shared année As Integer
    Private Shared packedtime As Integer
    Private Shared winddirection As Short
    Private Shared Sum_Packtime As Int32
    Public Shared yy As Integer

    ''' <summary>
    ''' Converts the timestamp to local time and subtracts 3600 when that local instant falls in
    ''' daylight saving time. For example, a summer timestamp in a zone with one hour of DST comes
    ''' back one hour earlier; a winter one comes back unchanged.
    ''' </summary>
    Public Shared Function AlignUTC(ByVal _UnixTimeStamp As UInt64) As UInt64
        Dim origin As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc), br As DateTime
        br = origin.AddSeconds(_UnixTimeStamp).ToLocalTime
        If TimeZoneInfo.Local.IsDaylightSavingTime(br) Then _UnixTimeStamp -= 3600
        Return _UnixTimeStamp
    End Function
    ''' <summary>
    ''' Adds the seconds to 1970-01-01 with no zone conversion and formats the result as 12 digits,
    ''' e.g. 0 gives "197001010000". The ByRef argument is not changed.
    ''' </summary>
    Public Shared Function Ts2Dat(ByRef UnixTimeStamp As UInt64) As String ''Récup Date à partir Ts UTC
        ''-------------------------------------
        Dim origin As DateTime = #1/1/1970#, br As DateTime
        br = origin.AddSeconds(UnixTimeStamp)

        Return Format(br, "yyyyMMddHHmm") ''aaaaMMjj
        ''-------------------------------------
    End Function


    ''' <summary>
    ''' Like Ts2Dat, but formats local time; as a side effect it sets the shared dst flag for that
    ''' instant.
    ''' </summary>
    Public Shared Function Ts2DatTZ(ByRef UnixTimeStamp As UInt64) As String ''Récup Date à partir Ts UTC avec TZ
        ''-------------------------------------
        Dim origin As DateTime = #1/1/1970#, br As DateTime
        br = DateAdd("s", UnixTimeStamp, origin).ToLocalTime
        dst = br.IsDaylightSavingTime
        ''---------
        Return Format(br, "yyyyMMddHHmm") ''aaaaMMjj
        ''-------------------------------------
    End Function

    ''' <summary>
    ''' Subtracts A times 0.120482 from P, e.g. P = 1013 and A = 100 give 1013 - 12.0482 =
    ''' 1000.9518.
    ''' </summary>
    Private Shared Function Pabs(ByVal P As Single, ByVal A As Single) As Single
        Return P - A * 0.120482F
    End Function

    ''' <summary>
    ''' Entry point of an import pass. It finds where the database stops, then copies and reads each
    ''' archive file from that month onward. It leaves the reader open between files and closes it
    ''' before the next copy.
    ''' </summary>
    Public Shared Sub Cherche_Fichier()
        ' With the database out of reach this pass is skipped; the next one tries again.
        If Not DB.Db.Connexion_DB() Then Return
        ' GetRecTs gives the last stored record; LastDBTstamp starts equal to TstampInit, and a
        ' value of 0 means nothing is stored yet.
        DB.Db.TstampInit = DB.Db.GetRecTs.Tstamp
        DB.Db.RecdateTZInit = DB.Db.GetRecTs.Recdatetz
        DB.Db.LastDBTstamp = DB.Db.TstampInit
        Try
            If DB.Db.LastDBTstamp <> 0 Then
                ''derniere record en base
                DB.Db.LastDBRecdate = CStr(DB.Db.RecdateTZInit)
                ' RecdateTZInit is read as a local "yyyyMMddHHmm" string, e.g. "202103151230"
                ' gives year "2021", month "03" and day "15". A shorter value throws and the catch
                ' below leaves these fields as they were.
                LastDBAnnee = DB.Db.LastDBRecdate.Substring(0, 4)
                LastDBMois = DB.Db.LastDBRecdate.Substring(4, 2)
                LastDBJour = DB.Db.LastDBRecdate.Substring(6, 2)
                TStampDayInit = DB.Db.Dat2TsTZ(LastDBAnnee & LastDBMois & LastDBJour & "0000")
                ''créer la date :
                currentDate = New DateTime(CInt(LastDBAnnee), CInt(LastDBMois), 1, 0, 0, 0)
                '' Obtain the time zone for the current locale.
                localZone = TimeZone.CurrentTimeZone
                currentOffset = localZone.GetUtcOffset(currentDate)
                ' UTC offset at the start of that month, in seconds, e.g. 3600 for a zone one hour
                ' ahead of UTC.
                fuseau = CInt(localZone.GetUtcOffset(currentDate).TotalSeconds)
                ' The threshold is the first of the month, not the day of the last record, so the
                ' whole month is reread and Calculs drops the records already stored.
                TStampDayInit = BaseTimestamp(currentDate)
                LastNomFich = LastDBAnnee & "-" & LastDBMois & ".wlk"
            End If
        Catch ex As Exception

        End Try
        ''=================================================
        ''on récupère les noms de fichiers
        Dim di As New IO.DirectoryInfo(DB.Db.I_RepIni)
        ' The files are sorted ordinally by name. Because names are "YYYY-MM.wlk" with zero-padded
        ' months, this order is chronological.
        Dim aryFi As IO.FileInfo() = di.GetFiles("*.wlk")
        Array.Sort(aryFi, Function(a, b) String.CompareOrdinal(a.Name, b.Name))
        Dim daFi As IO.FileInfo
        ' k ends as the last index, so with no .wlk files it stays -1 and the loop below does not
        ' run.
        Dim k As Integer = -1
        Dim str_files As String()
        str_files = Nothing
        For Each daFi In aryFi
            k += 1
            ReDim Preserve str_files(k)
            str_files(k) = daFi.Name
        Next
        aryFi = Nothing
        di = Nothing

        ''parcourir la liste
        MaJ_textB()

        Dim s As String
        Dim s2 As String = "0"

        For i As Integer = 0 To k

            ' Builds "YYYYMM" from the file name, e.g. "2021-03.wlk" gives "202103".
            s = str_files(i).Substring(0, 4) & str_files(i).Substring(5, 2)

            Try
                ' If the stored date cannot be cut to six characters, s2 keeps its earlier value,
                ' which starts as "0".
                s2 = DB.Db.RecdateTZInit.ToString.Substring(0, 6)
            Catch ex As Exception

            End Try            ''trouver le premier fichier > TSDB


            ' The test is a string comparison. With s2 = "202103", "202102" is skipped and
            ' "202103" is read again. With s2 = "0", no name is smaller, so every file is read.
            If s2 > s Then Continue For
            LastNomFich = str_files(i)
            DB.Db.Log(vbCrLf & Module1.trad_20 & LastNomFich & "    " & DB.Db.LastDBRecdate & " " & Now.TimeOfDay.ToString)

            DB.Db.I_fichier = DB.Db.I_RepIni & "\" & LastNomFich
            Try
                GC.Collect()
                ' If the old working copy cannot be deleted, the pass waits 100 ms and goes on,
                ' since the copy below overwrites the target anyway.
                If My.Computer.FileSystem.FileExists(Module1.METEO_COPY) Then
                    My.Computer.FileSystem.DeleteFile(Module1.METEO_COPY)
                End If
            Catch ex As Exception
                VP2read.Sleep(100)
            End Try
            Try
                Try
                    ' The previous file's reader and stream are closed first, because the working
                    ' copy is still open from the last LitVP2 and the overwrite would fail.
                    If Not IsNothing(binreader) Then binreader.Close()
                Catch ex As Exception
                End Try
                Try
                    If Not IsNothing(F_S) Then F_S.Dispose()
                Catch ex As Exception

                End Try
                My.Computer.FileSystem.CopyFile(DB.Db.I_fichier, Module1.METEO_COPY, True)
            Catch ex As Exception
                ' The retry closes, deletes and copies again outside any Try, so a second failure
                ' leaves Cherche_Fichier with an exception.
                DB.Db.Log(vbCrLf & Module1.trad_22 & LastNomFich & "    " & DB.Db.LastDBRecdate & " " & Now.TimeOfDay.ToString)
                If Not IsNothing(binreader) Then binreader.Close()
                If Not IsNothing(F_S) Then F_S.Dispose()
                My.Computer.FileSystem.DeleteFile(Module1.METEO_COPY)
                My.Computer.FileSystem.CopyFile(DB.Db.I_fichier, Module1.METEO_COPY, True)
            End Try
            ' Year and month now come from the file name instead of the database, so each file is
            ' judged against its own month start.
            LastDBAnnee = str_files(i).Substring(0, 4)
            LastDBMois = str_files(i).Substring(5, 2)
            ''créer la date :
            currentDate = New DateTime(CInt(LastDBAnnee), CInt(LastDBMois), 1, 0, 0, 0)
            LastDBJour = "01"
            ' Local midnight on the first of the file's month, as UTC Unix seconds. Day 1 in the
            ' header gets the same value and passes the LitVP2 test. Header entries that were left
            ' at 0 are below it and are skipped.
            TStampDayInit = BaseTimestamp(currentDate)
            LastNomFich = LastDBAnnee & "-" & LastDBMois & ".wlk"
            formexe.HiverEte(LastDBAnnee)
            formexe.MaJ_textF()

            ''--------------
            Try
                ' The timer is stopped and closed before the file is read.
                If Not IsNothing(timer2) Then
                    timer2.Stop()
                    timer2.Close()
                End If
            Catch ex As Exception
            End Try

            Try
                ' Errors from reading one file are swallowed so the loop goes on to the next file.
                LitVP2()
                MaJ_textB()
            Catch ex As Exception

            End Try

            ' When Running is false, the scan ends here. If LitVP2 already closed and cleared
            ' binreader, the Close call fails and is caught.
            If Not Running Then
                Try
                    binreader.Close()
                Catch ex As Exception
                End Try
                F_S.Dispose()
                Return
            End If

            DB.Db.Log(vbCrLf & Module1.trad_22 & LastNomFich & "  " & DB.Db.LastDBRecdate & " " & Now.TimeOfDay.ToString)
            LastNomFich = ""

        Next
        ' Reached only after every selected file has been read without Running turning false.
        DB.Db.I_Out = False
    End Sub

    ''' <summary>
    ''' Opens the working copy, creates binreader on it and reads the 212-byte header: 16
    ''' characters, the record count, then 32 day entries of three 16-bit values each. The position
    ''' is left at the first day's data for LitVP2.
    ''' </summary>
    Public Shared Sub Lit_Header()
        Try
            ' If the open fails, a message is shown and formexe.Arret is called.
            F_S = System.IO.File.Open(Module1.METEO_COPY, IO.FileMode.Open)
        Catch ex As Exception
            MsgBox(Module1.trad_21, MsgBoxStyle.Critical, Module1.trad_23)
            formexe.Arret()
        End Try
        binreader = New System.IO.BinaryReader(F_S)

        If IsNothing(binreader.BaseStream) Then Return

        binreader.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        headerblock = New _HEADERBLOCK
        With headerblock
            ReDim .idCode(15)
            .totalRecords = Nothing
            ReDim .dayIndex(32)
        End With

        ' Year and month come from LastNomFich, e.g. "2021-03.wlk" gives 2021 and 3.
        année = LastNomFich.Substring(0, 4)
        Dim Mois As Integer = LastNomFich.Substring(5, 2)
        For j As Integer = 0 To 15
            headerblock.idCode(j) = binreader.ReadChar()
        Next
        Dim origin As Date = New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Local)
        Dim ddd As DateTime = New DateTime(CInt(année), Mois, 1, 0, 0, 0, DateTimeKind.Local)
        ' ddd has Local kind, so ToUniversalTime shifts it by the zone offset. In UTC+1,
        ' 2021-03-01 00:00 gives 2021-02-28 23:00 UTC, which is 1614553200.
        Dim TSDay As UInt64 = CULng((ddd.ToUniversalTime() - origin).TotalSeconds)
        headerblock.totalRecords = binreader.ReadInt32()
        For j As Integer = 0 To 31                  ''--Jours
            Try
                headerblock.dayIndex(j).recordsInDay = binreader.ReadUInt16
                headerblock.dayIndex(j).startPos = binreader.ReadInt16
                headerblock.dayIndex(j).reserved2 = binreader.ReadUInt16

                ' Day 0, and days past the month's end such as 31 in April, make this constructor
                ' throw. The three values are already read, so the stream stays aligned, and
                ' TstampJour keeps 0.
                Dim ddj As DateTime = New DateTime(CInt(année), Mois, j, 0, 0, 0)
                Dim TSj As UInt64 = CULng((ddj.ToUniversalTime() - origin).TotalSeconds)
                ' Gives day 1 the month-start value computed above, which is the same instant.
                If j = 1 Then TSj = TSDay
                headerblock.dayIndex(j).TstampJour = TSj

            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Resets both summaries and reads the day's first two 88-byte blocks. Each block is decoded
    ''' only when its type byte matches; otherwise only that byte is consumed. The jour argument is
    ''' not used in the body.
    ''' </summary>
    Private Shared Sub Lit_DailySummary1(ByVal jour As Integer)
        ' Sum_Packtime is set to 0 at the start of each day.
        Sum_Packtime = 0
        dailysummary1 = New _DAILYSUMMARY1
        ReDim dailysummary1.timeValues(28)
        dailysummary2 = New _DAILYSUMMARY2
        With dailysummary2
            ReDim .timeValues(14)
            ReDim .dirBins(23)
            ReDim .Reserved2(10)
        End With
        If IsNothing(binreader.BaseStream) Then Return
        With dailysummary1
            Try
                .dataType = binreader.ReadByte
                If .dataType = 2 Then
                    .reserved = binreader.ReadByte
                    .dataSpan = binreader.ReadInt16
                    ' Temperatures are stored in tenths, e.g. a raw 725 becomes 72.5 before
                    ' DB.Db.F2C.
                    .hiOutTemp = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .lowOutTemp = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .hiInTemp = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .lowInTemp = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .avgOutTemp = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .avgInTemp = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .hiChill = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .lowChill = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .hiDew = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .lowDew = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .avgChill = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .avgDew = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .hiOutHum = binreader.ReadInt16 ''*10
                    .lowOutHum = binreader.ReadInt16 ''*10
                    .hiInHum = binreader.ReadInt16 ''*10
                    .lowInHum = binreader.ReadInt16 ''*10
                    .avgOutHum = binreader.ReadInt16 ''*10
                    '' (float) inHg * 1000.0
                    .hiBar = DB.Db.Hg2hPa(binreader.ReadInt16)
                    .lowBar = DB.Db.Hg2hPa(binreader.ReadInt16)
                    .avgBar = DB.Db.Hg2hPa(binreader.ReadInt16)
                    '' the layout of windSpeed is the same for all,
                    ''there is a scalar in link to varius unit wind speed
                    .hiSpeed = CSng(Math.Round(binreader.ReadInt16 * 0.1609F, 1))
                    .avgSpeed = CSng(Math.Round(binreader.ReadInt16 * 0.1609F, 1))
                    ' Wind run uses the same factor but is not rounded.
                    .dailyWindRunTotal = CSng(binreader.ReadInt16 * 0.1609)
                    .hi10MinSpeed = CSng(Math.Round(binreader.ReadInt16 * 0.1609F, 1)) '' miles per hour * 10.0
                    .dirHiSpeed = binreader.ReadByte  '' * 16 deg
                    .hi10MinDir = binreader.ReadByte  '' * 16 deg
                    .dailyRainTotal = DB.Db.In2cm(binreader.ReadInt16) / 1000.0
                    .hiRainRate = DB.Db.In2cm(binreader.ReadInt16) / 100.0
                    .dailyUVDose = binreader.ReadInt16  '' * 0.004307 W/m2
                    .hiUV = binreader.ReadByte  '' * 0.1
                    ' 56 - 30 = 26, so 27 time bytes are read, which closes the block at 88 bytes.
                    For i As Integer = 0 To 56 - 30
                        .timeValues(i) = binreader.ReadByte
                    Next
                End If
            Catch ex As Exception
            End Try
        End With

        With dailysummary2

            ''''' Get DailySummary2 Data ''''''''
            Try
                .dataType = binreader.ReadByte
                If .dataType = 3 Then
                    .reserved = binreader.ReadByte
                    .todaysWeather = binreader.ReadUInt16
                    .numWindPackets = binreader.ReadInt16
                    .hiSolar = binreader.ReadInt16
                    ' The division is converted back to Short with VB rounding to the nearest even
                    ' integer, e.g. a raw 125 gives 12.5, stored as 12.
                    .dailySolarEnergy = binreader.ReadInt16 / 10.0 ''W * 60 sec * 24 hr / 10.0
                    .minSunlight = binreader.ReadInt16
                    .dailyETTotal = binreader.ReadInt16 / 10.0

                    .hiHeat = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .lowHeat = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .avgHeat = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                    .hiTHSW = DB.Db.F2C(binreader.ReadInt16 / 10.0) '' degrees !
                    .lowTHSW = DB.Db.F2C(binreader.ReadInt16 / 10.0) '' degrees !
                    .hiTHW = DB.Db.F2C(binreader.ReadInt16 / 10.0) '' degrees !
                    .lowTHW = DB.Db.F2C(binreader.ReadInt16 / 10.0) '' degrees !

                    ' The degree-day value goes through DB.Db.F2C and Math.Abs, so it is never
                    ' negative.
                    .integratedHeatDD65 = Math.Abs(DB.Db.F2C(binreader.ReadInt16() / 10.0))
                    .hiWetBulb = DB.Db.F2C(binreader.ReadInt16 / 10.0) '' degrees !
                    .lowWetBulb = DB.Db.F2C(binreader.ReadInt16 / 10.0) '' degrees !
                    .avgWetBulb = DB.Db.F2C(binreader.ReadInt16 / 10.0) '' degrees !
                    For j As Integer = 0 To 23
                        .dirBins(j) = binreader.ReadByte  '' * 16 deg
                    Next

                    For j As Integer = 0 To 15 - 1
                        .timeValues(j) = binreader.ReadByte
                    Next
                    .integratedCoolDD65 = Math.Abs(DB.Db.F2C(binreader.ReadInt16 / 10.0))
                    For j As Integer = 0 To 10
                        .Reserved2(j) = binreader.ReadByte
                    Next
                End If

            Catch ex As Exception

            End Try
        End With
    End Sub

    ''' <summary>
    ''' Divides by 2.54 and rounds to two decimals, e.g. 76.2 gives 30.0. The Single result is
    ''' widened to Double on return.
    ''' </summary>
    Private Shared Function In2mbar(ByVal Inch As Single) As Double
        Return CSng(Math.Round(Inch / 2.54F, 2))
        'mbar
        '1 inHg = 33.86389 mbar
        '1 mbar = 0.0295299887 inHg

        '1 millimeter of mercury = 1.333223684 mbar

        '1 millibar = 0.7500617 mm Hg
    End Function



    ''' <summary>
    ''' Reads interval records 1 to nbDataRec - 2 of day jour, 88 bytes each, and passes each one to
    ''' Calculs as soon as it is decoded. DataRecord is resized to the day's count for every day, so
    ''' values from an earlier day never serve as fallbacks. Index 0 stays empty, and fallbacks look
    ''' back only when index &gt; 1.
    ''' </summary>
    Private Shared Sub Lit_DATARECORD(ByVal nbDataRec As Integer, ByVal jour As Integer)

        ' interval holds the raw archive-interval byte of the current record.
        Dim interval As Integer = 0
        Dim origin As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        Dim tempPacket As Integer


        Try
            ' The array has nbDataRec + 1 slots. The day's count includes the two summary blocks,
            ' so 290 gives records 1..288.
            ReDim DataRecord(nbDataRec)
            For index As Integer = 1 To nbDataRec - 2
                Debug.Print(headerblock.dayIndex(jour + 1).TstampJour.ToString)
                With DataRecord(index)
                    .vp2 = True
                    ' The arrays are sized to the counts read below: 4 leaf, 6 new-sensor, 6 soil
                    ' and 4 wetness values, and 7 extra temperature and humidity values.
                    ReDim .leafTemp(3)
                    ReDim .newSensors(5)
                    ReDim .soilTemp(5)
                    ReDim .soilMoisture(5)
                    ReDim .leafWetness(3)

                    ReDim .extraTemp(6)
                    ReDim .extraHum(6)
                    Try
                        .dataType = binreader.ReadByte
                        ' Only type-1 blocks are decoded and sent to Calculs; any other type
                        ' consumes just its first byte.
                        If .dataType = 1 Then
                            '' Read the archiveInterval
                            '' archiveInterval is in minutes.
                            '' Each archiver interval period is written
                            ''`into the data record according to this value
                            '' thus overwriting previous time periods
                            '' so if archiveInterval = 30 ,
                            '' then the record at Hour 47, Min 00
                            '' covers all 48 records from 0:00 .. 0:30
                            '' and from 23:00 .. 23:30
                            '' because of this you need to
                            '' collect data only at archiveInterval
                            '' time periods and compose a time_values array
                            '' just like the rechead array
                            interval = binreader.ReadByte
                            ' For example, an interval byte of 5 gives 12 and 30 gives 2. Bytes of
                            ' 120 and above round to 0, which the next test replaces with 12.
                            .archiveInterval = CByte(60.0 / interval)
                            If .archiveInterval = 0 Then
                                .archiveInterval = &HC   ': 5 minutes on force à 12
                            End If
                            .iconFlags = binreader.ReadByte
                            .moreFlags = binreader.ReadByte
                            Dim packtime As Integer = binreader.ReadInt16   '' minutes * 60 (secondes)
                            ' packtime counts minutes from the day's midnight. For example, 750
                            ' (12:30) adds 45000 seconds to the day timestamp in the header.
                            Dim refpacket2 As Integer = packtime * 60
                            Try
                                .packedTime = headerblock.dayIndex(jour).TstampJour + refpacket2

                                ' recdate keeps the UTC time, while recdateTZ and amj use local
                                ' time, so near midnight the two dates can differ.
                                Dim utcTime As DateTime = origin.AddSeconds(.packedTime)
                                Dim localTime As DateTime = origin.AddSeconds(.packedTime).ToLocalTime
                                .recdateTZ = Format(localTime, "yyyyMMddHHmm")
                                .recdate = Format(utcTime, "yyyyMMddHHmm")
                                .amj = Format(localTime, "yyyyMMdd")
                            Catch ex As Exception

                            End Try

                            ' A raw value below -100 (colder than -10.0 °F) is treated as missing.
                            ' The record then takes the previous record's value, or 0 for record
                            ' 1, because DataRecord holds only the current day.
                            tempPacket = binreader.ReadInt16
                            'invalid value
                            If tempPacket < -100 Then
                                If index > 1 Then
                                    .outsideTemp = DataRecord(index - 1).outsideTemp
                                Else
                                    .outsideTemp = 0.0
                                End If
                            Else
                                .outsideTemp = DB.Db.F2C(tempPacket / 10.0)
                            End If
                            tempPacket = binreader.ReadInt16
                            '' * 10.0 deg F to deg C
                            If tempPacket < -100 Then
                                If index > 1 Then
                                    .hiOutsideTemp = DataRecord(index - 1).hiOutsideTemp
                                Else
                                    .hiOutsideTemp = 0.0
                                End If
                            Else
                                .hiOutsideTemp = DB.Db.F2C(tempPacket / 10.0)
                            End If

                            tempPacket = binreader.ReadInt16
                            'invalid value
                            If tempPacket < -100 Then
                                If index > 1 Then
                                    .lowOutsideTemp = DataRecord(index - 1).lowOutsideTemp
                                Else
                                    .lowOutsideTemp = 0.0
                                End If
                            Else
                                .lowOutsideTemp = DB.Db.F2C(tempPacket / 10.0)
                            End If

                            '' * 10.0 deg F to deg C
                            .insideTemp = DB.Db.F2C(binreader.ReadInt16 / 10.0)
                            '' * 1000.0 inHg to hPa
                            .sealevelpressure = DB.Db.Hg2hPa(binreader.ReadInt16)
                            .outsideHum = binreader.ReadInt16 / 10.0
                            ' Negative humidity falls back to the last stored record in
                            ' DB.Db.Old_datarecord, not to the previous record of this day.
                            If .outsideHum < 0 Then .outsideHum = DB.Db.Old_datarecord.outsideHum
                            .insideHum = binreader.ReadInt16 / 10.0
                            Dim rainPacket As Integer = binreader.ReadInt16
                            Dim hirainPacket As Integer = binreader.ReadInt16
                            ' Both rain values go through Pluie, which decodes the collector-type
                            ' bits. The peak rate is then divided by 12.7.
                            .rain = Pluie(CShort(rainPacket))
                            .hiRainRate = Pluie(CShort(hirainPacket)) / 12.7
                            ' Interval wind speeds are raw tenths of mph times 0.1609 and are not
                            ' rounded, e.g. 50 gives 8.045.
                            .windSpeed = CSng(binreader.ReadInt16 * 0.1609)  ''miles per hour * 10.0
                            .hiWindSpeed = CSng(binreader.ReadInt16 * 0.1609)  ''miles per hour * 10.0
                            ' The direction byte goes to the shared Winddir; Calculs turns it into
                            ' degrees for this same record before the next one is read.
                            Winddir = binreader.ReadByte
                            .hiWindDirection = binreader.ReadByte
                            .numWindSamples = binreader.ReadInt16
                            .solarRad = binreader.ReadInt16
                            ' Negative radiation uses the previous record's value, or 0 for record
                            ' 1.
                            If .solarRad < 0 Then
                                If index > 1 Then
                                    .solarRad = DataRecord(index - 1).solarRad
                                Else
                                    .solarRad = 0
                                End If
                            End If
                            .hisolarRad = binreader.ReadInt16
                            If .hisolarRad < 0 Then
                                If index > 1 Then
                                    .hisolarRad = DataRecord(index - 1).hisolarRad
                                Else
                                    .hisolarRad = 0
                                End If
                            End If
                            ' UV is stored in tenths. Anything above 15.0, e.g. a raw 255 (25.5),
                            ' takes the previous value instead.
                            .UV = binreader.ReadByte / 10.0
                            If .UV > 15 Then    '15 sont des anomalies
                                If index > 1 Then
                                    .UV = DataRecord(index - 1).UV
                                Else
                                    .UV = 0
                                End If
                            End If
                            .hiUV = binreader.ReadByte / 10.0
                            If .hiUV > 15 Then   '15 sont des anomalies
                                If index > 1 Then
                                    .hiUV = DataRecord(index - 1).hiUV
                                Else
                                    .hiUV = 0
                                End If
                            End If
                            ' These come from dailysummary2, so Lit_DailySummary1 must run for the
                            ' same day before this method.
                            .hiTHSW = dailysummary2.hiTHSW
                            .lowTHSW = dailysummary2.lowTHSW
                            .hiTHW = dailysummary2.hiTHW
                            .lowTHW = dailysummary2.lowTHW
                            For j As Integer = 0 To 3
                                ' Temperature bytes are stored with an offset of 0x5A, e.g. 162
                                ' becomes 72. Calculs then passes the result through DB.Db.F2C.
                                .leafTemp(j) = binreader.ReadByte - &H5A
                            Next
                            .extraRad = binreader.ReadInt16
                            For j As Integer = 0 To 5
                                .newSensors(j) = binreader.ReadInt16
                            Next
                            .forecast = binreader.ReadByte
                            Dim Output_ET As Single
                            Output_ET = binreader.ReadByte
                            ' ET is raw times 0.0254, e.g. 10 gives 0.254; a zero byte leaves the
                            ' field at its default.
                            If Output_ET > 0 Then
                                .ET = Output_ET * 0.0254
                            End If
                            For j As Integer = 0 To 5
                                .soilTemp(j) = binreader.ReadByte - &H5A
                            Next

                            For j As Integer = 0 To 5
                                .soilMoisture(j) = binreader.ReadByte
                            Next
                            For j As Integer = 0 To 3
                                .leafWetness(j) = binreader.ReadByte
                            Next

                            For j As Integer = 0 To 6
                                .extraTemp(j) = binreader.ReadByte - &H5A
                            Next
                            For j As Integer = 0 To 6
                                .extraHum(j) = binreader.ReadByte
                            Next
                            ''--------------------------
                            ''On a le contenu des 15 capteurs
                            ''Piste, on peut détourner ces capteurs pour de nouvelles passerelles
                            ''---------------------------
                            MaJ_textB()
                            ' Each record is sent to Calculs as soon as it is decoded, so
                            ' fallbacks to index - 1 see the previous record in its final state.
                            Calculs(index, jour)
                        End If
                    Catch ex As Exception

                    End Try
                End With
                ' Running is checked after each record, and DoEvents keeps the form responsive
                ' during a long day.
                If Not Running Then
                    Exit Sub
                End If
                System.Windows.Forms.Application.DoEvents()
            Next
            If Not Running Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' The upper bits of the raw value select a collector type. The offset is removed and the rest
    ''' is scaled. For example, 0x3005 (12293) gives 5 × 1.0 = 5, 0x1003 (4099) gives 3 × 0.254 =
    ''' 0.762, rounded to 0.8, and a plain 10 gives 25.4. Zero and negative values give 0.
    ''' </summary>
    Private Shared Function Pluie(ByVal LaPluie As Short) As Single
        ''Valeurs du rain guage
        Dim coeffPluie As Single = 0.0
        Select Case LaPluie
            Case Is >= 24576  ''tip 600
                coeffPluie = 0.1
                Return CSng(Math.Round((LaPluie - &H6000) * coeffPluie, 1))
            Case Is >= 12288  ''tip 1000
                coeffPluie = 1.0
                Return CSng(Math.Round((LaPluie - &H3000) * coeffPluie, 1))
            Case Is >= 8192   ''tip 200
                coeffPluie = 0.2
                Return CSng(Math.Round((LaPluie - &H2000) * coeffPluie, 1))
            Case Is >= 4096   ''tip 10
                coeffPluie = 0.254  '' millimeters (Metric - 1/10 millimeters)
                Return CSng(Math.Round((LaPluie - &H1000) * coeffPluie, 1))
            Case Is > 0  ''tip 1000
                coeffPluie = 2.54        ''millimeters (Metric - 1/10 millimeters)
                Return CSng(Math.Round(LaPluie * coeffPluie, 1))
            Case Else                   ''absence de trame
                Return 0.0
        End Select
    End Function

    ''' <summary>
    ''' yy is set to index, so the loop runs for record index only. A record that is not newer than
    ''' LastDBTstamp returns at once; this is how rereading a whole month avoids duplicates. After a
    ''' store, TstampInit and LastDBTstamp move to this record, so any later record with the same or
    ''' an earlier time is skipped.
    ''' </summary>
    Private Shared Function Calculs(ByVal index As Integer, ByVal jour As Integer)
        ''''''--------------------
        yy = index

        For i As Integer = yy To index
            If yy < 1 Then yy = 1
            With DataRecord(i)
                Try
                    ' Records at or before the last stored timestamp return here without changing
                    ' any state.
                    If Not (DB.Db.LastDBTstamp < .packedTime) Then Return True

                    DB.Db.DataRecordLive = .packedTime
                    ' Only extra channels 1–3, soil channels 1–4 and leaf wetness 1–3 are copied
                    ' into named fields. Temperatures go through DB.Db.F2C and humidity and
                    ' moisture are copied as they are.
                    .ch1temperature = DB.Db.F2C(.extraTemp(0))
                    .ch1humidity = .extraHum(0)
                    .ch2temperature = DB.Db.F2C(.extraTemp(1))
                    .ch2humidity = .extraHum(1)
                    .ch3temperature = DB.Db.F2C(.extraTemp(2))
                    .ch3humidity = .extraHum(2)
                    .soil1temperature = DB.Db.F2C(.soilTemp(0))
                    .soil1moisture = .soilMoisture(0)
                    .leaf1Wetness = .leafWetness(0)
                    .soil2temperature = DB.Db.F2C(.soilTemp(1))
                    .soil2moisture = .soilMoisture(1)
                    .leaf2Wetness = .leafWetness(1)
                    .soil3temperature = DB.Db.F2C(.soilTemp(2))
                    .soil3moisture = .soilMoisture(2)
                    .leaf3Wetness = .leafWetness(2)
                    .soil4temperature = DB.Db.F2C(.soilTemp(3))
                    .soil4moisture = .soilMoisture(3)
                    ''------------------

                    DB.Db.Last_DB_DATA()
                    Try
                        ' Direction codes 0..15 are sixteenths of a circle, e.g. 4 gives 90
                        ' degrees, and 0xFF repeats the last stored direction. Any other code
                        ' leaves windDirection at its default.
                        Select Case Winddir
                            Case 0 To &HF
                                .windDirection = (Winddir * 22.5)
                            Case &HFF
                                .windDirection = (DB.Db.Old_datarecord.windDirection)
                        End Select
                    Catch ex As Exception
                        .windDirection = 0
                    End Try

                    ''''''--------------------
                    MaJ_textB()
                    Affiche_Data()
                    ' The record is copied into DB.Db.DataRecord, and then Calcul_standards,
                    ' Scharge_DB and FinCharge are called in that order to store it.
                    If DataRecord(index).packedTime > DB.Db.TstampInit Then
                        DB.Db.DataRecord = DataRecord(index)
                        DB.Db.Calcul_standards()
                        DB.Db.Scharge_DB()
                        DB.Db.retry = True
                        DB.Db.FinCharge()
                        If formexe.LogDet Then DB.Db.Log("enreg " & .recdateTZ.ToString & " " & Now.TimeOfDay.ToString)
                        If DB.Db.LastDBTstamp < .packedTime Then
                            DB.Db.Recup_jour = False
                        End If
                        ' When DB.Db.HS is set after the store, the application exits.
                        If DB.Db.HS Then Application.Exit()
                        ' Both marks move to this record, so a later record with the same time is
                        ' rejected at the check above.
                        DB.Db.TstampInit = .packedTime
                        DB.Db.LastDBTstamp = .packedTime
                        MaJ_textB()
                        If Not Running Then Return False
                    End If
                Catch ex As Exception
                    ' The log line holds both timestamps, so the failing record can be found;
                    ' processing then goes on with the next record.
                    DB.Db.Log(DB.Db.LastDBTstamp & " " & .packedTime & " " & .recdateTZ.ToString & "  err" & vbCr & vbCr & ex.ToString)
                End Try
                yy = index
            End With
            If Not Running Then
                Return False        ''on a atteint  la dernière data en base
            End If
        Next

        Return True
    End Function



    ''' <summary>
    ''' Reads one working copy from start to end. It refreshes the database marks, reads the header,
    ''' then decodes each non-empty day in order 1..31. It closes and clears the reader whenever
    ''' Running turns false.
    ''' </summary>
    Private Shared Sub LitVP2()

        If Not Running Then
            binreader.Close()
            F_S.Dispose()
            binreader = Nothing
            Exit Sub
        End If
        ''*****************

        Try
            Try
                ' The marks are refreshed for each file, so records stored while reading the
                ' previous file count as already stored.
                DB.Db.TstampInit = DB.Db.GetRecTs.Tstamp
                DB.Db.RecdateTZInit = DB.Db.GetRecTs.Recdatetz
                DB.Db.LastDBTstamp = DB.Db.TstampInit

            Catch ex As Exception

            End Try
            Lit_Header()
            formexe.MaJ_textF()

            ' Day entry 0 is read by Lit_Header but never processed here.
            For i As Integer = 1 To 31
                If headerblock.dayIndex(i).recordsInDay <> 0 Then
                    ' The reader moves forward through the file without seeking (startPos is not
                    ' used), so a skipped day must still consume its bytes. A day of 290 consumes
                    ' 290 × 88 = 25520 bytes.
                    If headerblock.dayIndex(i).TstampJour < TStampDayInit Then

                        ' The day's two summaries and its interval records, 88 bytes each.
                        binreader.ReadBytes(headerblock.dayIndex(i).recordsInDay * 88)
                        DB.Db.Log("Nb rec" & i & " erreur  ts jour " & headerblock.dayIndex(i + 1).TstampJour & "init " & TStampDayInit & vbCr)
                    Else
                        Dim recordsInDay As UInt16 = headerblock.dayIndex(i).recordsInDay
                        ' The summaries come first because they are the first two blocks of the
                        ' day, and Lit_DATARECORD copies fields from dailysummary2.
                        Lit_DailySummary1(i)
                        Lit_DATARECORD(recordsInDay, i)
                    End If
                End If
                If Not Running Then
                    binreader.Close()
                    F_S.Dispose()
                    binreader = Nothing
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            DB.Db.Log("Nb rec" & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the last stored record from DB.Db.Old_datarecord on the form, not the record being
    ''' decoded.
    ''' </summary>
    Private Shared Sub Affiche_Data()
        With DB.Db.Old_datarecord
            formexe.ABaro.Text = DB.Db.FormatOneDecimal(.sealevelpressure)
            formexe.AGust.Text = .hiWindSpeed.ToString
            formexe.AWind.Text = .windSpeed.ToString
            formexe.ADir.Text = .windDirection.ToString
            formexe.Auv.Text = .UV.ToString
            formexe.ARad.Text = .solarRad.ToString
            formexe.APlu.Text = .rain.ToString
            formexe.APluJ.Text = .rain_daily.ToString
            formexe.ATemp.Text = .outsideTemp.ToString
            formexe.AHum.Text = .outsideHum.ToString
            formexe.VPLastDBTS.Text = .packedTime.ToString
            formexe.VPLastDBRecTZ.Text = .recdateTZ.ToString

        End With
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Shows the last stored timestamp and its local date, then lets the form repaint.
    ''' </summary>
    Private Shared Sub MaJ_textB()
        formexe.VPLastDBTS.Text = DB.Db.LastDBTstamp.ToString
        formexe.VPLastDBRecTZ.Text = DB.Db.TimestampToLocalDate(DB.Db.LastDBTstamp)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Val turns non-numeric text into 0. One hour is added when the resulting date falls in
    ''' daylight saving time by the local rules.
    ''' </summary>
    Public Shared Function UnixToTime(ByVal strUnixTime As String) As DateTime
        UnixToTime = DateAdd(DateInterval.Second, Val(strUnixTime), #1/1/1970#)
        If UnixToTime.IsDaylightSavingTime Then
            UnixToTime = DateAdd(DateInterval.Hour, 1, UnixToTime)
        End If
    End Function
    ''' <summary>
    ''' Treats currentDate as local time. In UTC+1, 2021-03-01 00:00 becomes 2021-02-28 23:00 UTC,
    ''' which gives 1614553200.
    ''' </summary>
    Private Shared Function BaseTimestamp(ByVal currentDate As DateTime) As UInt64
        'Convertit une Date en timestamp avec fuseau du systeme local
        Dim origin As DateTime = New DateTime(1970, 1, 1, 0, 0, 0)
        Return CULng((currentDate.ToUniversalTime() - origin).TotalSeconds)
    End Function
End Class
