' Reads a binary weather archive (the file at METEO_COPY), converts its readings to metric values
' and hands each new interval record to the DB.db loading routines. LitVP2 drives the read. It
' sets LastDBTstamp from TstampInit, then Lit_Header opens the file and reads the header. For each
' selected day it calls lit_DailySummary1 and then lit_DATARECORD, which decodes records into the
' shared DataRecord array and calls calculs for each one. calculs skips anything at or before
' LastDBTstamp and pushes the rest to the database. Every read advances one shared binreader, so
' the calls must follow the file's block order or every later field is misread.
Imports System.IO
Imports DB
Imports DB.db

''' <summary>
''' All members used by LitVP2 are Shared, so the reader, header, summaries and record array are
''' single process-wide state.
''' </summary>
Public Class VP2read
    Public D_F As Date
    Public Shared MaxTS As ULong = 0
    Public Shared Rain_3H As Double = 0
    ''' <summary>
    ''' Header layout as read by Lit_Header: 16 chars, one Int32 and 32 six-byte day entries, 212
    ''' bytes in all when each char is one byte.
    ''' </summary>
    Public Structure _HEADERBLOCK
        ''' <summary>
        ''' VBFixedArray only sizes the array for VB file functions; New does not allocate it, which
        ''' is why Lit_Header ReDims idCode and dayIndex itself.
        ''' </summary>
        <VBFixedArray(15)> Public idCode() As Char
        Public totalRecords As Integer
        ''' <summary>
        ''' Bound 32 gives 33 slots; only 0 to 31 are filled from the file, so slot 32 keeps its
        ''' defaults.
        ''' </summary>
        <VBFixedArray(32)> Public dayIndex() As _DAYINDEX
    End Structure

    ''' <summary>
    ''' The first three fields come from the file; TstampJour is computed in Lit_Header, not read.
    ''' </summary>
    Public Structure _DAYINDEX
        Dim recordsInDay As UShort
        Dim startPos As Short
        Dim reserved2 As UShort
        ''' <summary>
        ''' Start of the entry's day in seconds; lit_DATARECORD adds each record's minute offset to
        ''' it.
        ''' </summary>
        Dim TstampJour As ULong
    End Structure

    ''' <summary>
    ''' Holds the first 88-byte summary block of a day, already converted: temperatures through F2C,
    ''' pressures through Hg2hPa, wind speeds scaled.
    ''' </summary>
    Public Structure _DAILYSUMMARY1
        Dim dataType As Byte
        Dim reserved As Byte
        Dim dataSpan As Short

        Dim hiOutTemp As Single
        Dim lowOutTemp As Single
        Dim hiInTemp As Single
        Dim lowInTemp As Single
        Dim avgOutTemp As Single
        Dim avgInTemp As Single
        Dim hiChill As Single
        Dim lowChill As Single
        Dim hiDew As Single
        Dim lowDew As Single
        Dim avgChill As Single
        Dim avgDew As Single

        Dim hiOutHum As Short
        Dim lowOutHum As Short
        Dim hiInHum As Short
        Dim lowInHum As Short
        Dim avgOutHum As Short

        Dim hiBar As Single
        Dim lowBar As Single
        Dim avgBar As Single

        Dim hiSpeed As Single
        Dim avgSpeed As Single
        Dim dailyWindRunTotal As Single
        Dim hi10MinSpeed As Single
        Dim dirHiSpeed As Byte
        Dim hi10MinDir As Byte

        Dim dailyRainTotal As Single
        Dim hiRainRate As Single

        Dim dailyUVDose As Short
        Dim hiUV As Byte

        ''' <summary>
        ''' Sized to 29 by lit_DailySummary1, but only 27 bytes are read into it, which keeps the
        ''' block at 88 bytes.
        ''' </summary>
        Dim timeValues() As Byte
    End Structure

    ''' <summary>
    ''' Second 88-byte summary block of a day; its THSW and THW extremes are copied into every
    ''' interval record of that day.
    ''' </summary>
    Public Structure _DAILYSUMMARY2
        Dim dataType As Byte
        Dim reserved As Byte

        Dim todaysWeather As UShort
        Dim numWindPackets As Short
        Dim hiSolar As Short
        Dim dailySolarEnergy As Short
        Dim minSunlight As Short
        Dim dailyETTotal As Short
        Dim hiHeat As Single
        Dim lowHeat As Single
        Dim avgHeat As Single
        Dim hiTHSW As Single
        Dim lowTHSW As Single
        Dim hiTHW As Single
        Dim lowTHW As Single
        Dim integratedHeatDD65 As Single
        Dim hiWetBulb As Single
        Dim lowWetBulb As Single
        Dim avgWetBulb As Single

        ''' <summary>
        ''' 24 direction bytes, then 15 time bytes, one Int16 and 11 reserved bytes complete the 88.
        ''' </summary>
        Dim dirBins() As Byte
        Dim timeValues() As Byte

        Dim integratedCoolDD65 As Single
        Dim Reserved2() As Byte

    End Structure

    Public Structure TSDates
        Dim TSEte As UInt32
        Dim TSHiver As UInt32
    End Structure
    ''' <summary>
    ''' Interval records of the day being read, stored from index 1 upward; slot 0 is never filled
    ''' by lit_DATARECORD, and each day overwrites the previous day's slots.
    ''' </summary>
    Public Shared DataRecord(0) As DB.db._DATARECORD
    Public Shared LastNomFich As String
    ''' <summary>
    ''' Held open between calls; LitVP2 closes it and the reader only when running is false.
    ''' </summary>
    Public Shared F_S As FileStream
    Public Shared binreader As BinaryReader
    Private Shared FirstTimestamp As ULong
    Private Shared DayTimestamp(32) As Long
    Private Shared DayRecordsNr(32) As UShort
    ''' <summary>
    ''' Added to each day entry's offset in Lit_Header, and the lower bound LitVP2 uses to decide
    ''' whether a day is decoded or skipped.
    ''' </summary>
    Private Shared TStampDayInit As ULong
    Private Shared LastDBAnnee As String
    Private Shared LastDBMois As String
    Private Shared LastDBJour As String
    Private Shared LastFileDate As Date
    Private Shared LastFileName As String

    ''' <summary>
    ''' Recreated for every day by lit_DailySummary1, so fields of a block that failed to read fall
    ''' back to zero, not to the previous day.
    ''' </summary>
    Public Shared dailysummary1 As New _DAILYSUMMARY1
    Public Shared dailysummary2 As New _DAILYSUMMARY2
    Public Shared headerblock As New _HEADERBLOCK
    Private Shared Dayindex As New _DAYINDEX
    ''' <summary>
    ''' Direction byte of the most recent record, kept outside the record; calculs reads it straight
    ''' after the same record is decoded, so nothing may read another record in between.
    ''' </summary>
    Public Shared Winddir As Single
    Public Shared coeff As Single
    ''' <summary>
    ''' Filled by CalcHeureEte: the two local clock times, their day of month and their seconds from
    ''' the 1970 base.
    ''' </summary>
    Public Shared HivDate, EteDate As Date, HivJour, EteJour As Integer
    Public Shared HivTS, EteTS As ULong
    Private Shared annees(2022, 1) As Long
    ''' <summary>
    ''' Raw minute count of the current record, read as Int16 then widened.
    ''' </summary>
    Private Shared packedtime As ULong
    Private Shared winddirection As Short
    ''' <summary>
    ''' Seconds within the day of the current record, packedtime times 60; reset to 0 for each day
    ''' by lit_DailySummary1.
    ''' </summary>
    Private Shared Sum_Packtime As Integer
    Public Shared yy As Integer    ' indice pour le nombre de records archive_r à traiter 
    Public Shared timer2 As System.Timers.Timer
    Private Shared currentDate As Date
    Private Shared localZone As TimeZone
    ''' <summary>
    ''' localZone, currentOffset and fuseau are overwritten by every Ts2DatTZ call.
    ''' </summary>
    Private Shared currentOffset As TimeSpan
    Private Shared fuseau As Integer

    ''' <summary>
    ''' Win32 Sleep from kernel32; blocks the calling thread for the given number of milliseconds.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    ''' <summary>
    ''' Each date is built as a text string and parsed by the current culture, so the code assumes
    ''' day-first order. Weekday with Monday as the first day gives 1 to 7, and 32 minus that lands
    ''' on the last Sunday of the month. If the 25th is a Monday, 1 gives the 31st; if it is a
    ''' Sunday, 7 keeps the 25th. The results go to the shared Ete and Hiv fields, and the return
    ''' value is always 999.
    ''' </summary>
    Public Shared Function CalcHeureEte(ByVal annee As Integer) As Integer
        Dim basedate As New Date(1970, 1, 1, 0, 0, 0)
        Dim JourSem As Short 'semaine 
        EteDate = "25/03/" & annee & " 01:00:00"
        JourSem = Weekday(EteDate, FirstDayOfWeek.Monday)
        EteDate = (32 - JourSem) & "/03/" & annee & " 01:00:00"
        EteJour = (32 - JourSem)
        ' DateDiff counts seconds from the 1970 base with no zone shift, so EteTS is a local clock
        ' value, not UTC.
        EteTS = DateDiff("s", basedate, EteDate)

        HivDate = "25/10/" & annee & " 01:00:00"
        JourSem = Weekday(HivDate, FirstDayOfWeek.Monday)
        HivDate = (32 - JourSem) & "/10/" & annee & " 01:00:00"
        HivJour = (32 - JourSem)
        HivTS = DateDiff("s", basedate, HivDate)

        Return 999
    End Function
    ''' <summary>
    ''' Recdate must hold at least 12 digits as yyyyMMddHHmm; seconds are set to 0. The clock time
    ''' is counted from the 1970 base without any zone offset, so Ts2Dat turns the result back into
    ''' the same string.
    ''' </summary>
    Public Shared Function Dat2Ts(ByRef Recdate As String) As ULong
        Dim basedate As New Date(1970, 1, 1, 0, 0, 0)
        Dim localZone As TimeZone = TimeZone.CurrentTimeZone
        Dim currentDate As Date

        Dim UnixTimeStamp As Double
        currentDate = New Date(Recdate.Substring(0, 4), Recdate.Substring(4, 2), Recdate.Substring(6, 2), _
            Recdate.Substring(8, 2), Recdate.Substring(10, 2), 0)
        UnixTimeStamp = CULng(DateDiff("s", basedate, currentDate))
        Return Math.Round(UnixTimeStamp)
    End Function
    ''' <summary>
    ''' Same parsing as Dat2Ts, but the local UTC offset valid on that date is added first. With an
    ''' offset of one hour, the result is 3600 more than Dat2Ts gives for the same string.
    ''' </summary>
    Public Shared Function Dat2TsTZ(ByRef Recdate As String) As ULong
        Dim basedate As New Date(1970, 1, 1, 0, 0, 0)
        Dim localZone As TimeZone = TimeZone.CurrentTimeZone
        Dim currentDate As Date
        Dim currentOffset As TimeSpan

        currentDate = New Date(Recdate.Substring(0, 4), Recdate.Substring(4, 2), Recdate.Substring(6, 2), _
            Recdate.Substring(8, 2), Recdate.Substring(10, 2), 0)
        currentOffset = localZone.GetUtcOffset(currentDate)
        currentDate = currentDate + currentOffset
        Return DateDiff("s", basedate, currentDate)
    End Function
    ''' <summary>
    ''' The stamp is treated as local time and made an hour smaller when that local time falls in
    ''' daylight saving time; otherwise it is returned unchanged.
    ''' </summary>
    Public Shared Function alignUTC(ByVal _UnixTimeStamp As ULong) As ULong
        Dim basedate As Date
        basedate = New DateTime(1970, 1, 1, 0, 0, 0)
        Dim dtToConvert As Date
        dtToConvert = basedate.ToUniversalTime.AddSeconds(_UnixTimeStamp).ToLocalTime
        If System.TimeZoneInfo.Local.IsDaylightSavingTime(dtToConvert) Then
            _UnixTimeStamp -= 3600
        End If
        Return _UnixTimeStamp
    End Function

    ''' <summary>
    ''' Inverse of Dat2Ts at minute precision: seconds are dropped, so 90 seconds past the base
    ''' formats with minute 01.
    ''' </summary>
    Public Shared Function Ts2Dat(ByRef UnixTimeStamp As ULong) As String
        Dim basedate As New Date(1970, 1, 1, 0, 0, 0)
        Dim current As Date
        current = basedate.AddSeconds(UnixTimeStamp)
        Return Format(current, "yyyyMMddHHmm")
    End Function
    ''' <summary>
    ''' The stamp is taken as a clock time and shifted by the local UTC offset valid at that moment.
    ''' The offset in seconds is also left in the shared fuseau.
    ''' </summary>
    Public Shared Function Ts2DatTZ(ByRef UnixTimeStamp As ULong) As String

        Dim resultat As String
        Dim basedate As New Date(1970, 1, 1, 0, 0, 0)
        Dim current As Date
        current = basedate.AddSeconds(UnixTimeStamp)
        localZone = TimeZone.CurrentTimeZone
        currentOffset = localZone.GetUtcOffset(current)
        fuseau = localZone.GetUtcOffset(current).TotalSeconds
        Dim inDST As Boolean = localZone.GetDaylightChanges(LastDBAnnee).Start >= current And localZone.GetDaylightChanges(LastDBAnnee).End <= current
        current = current.AddSeconds(fuseau)
        resultat = Format(current, "yyyyMMddHHmm")
        Return resultat

    End Function
    ''' <summary>
    ''' Subtracts a fixed multiple of A from P: A of 100 takes 12.0482 off P.
    ''' </summary>
    Private Shared Function Pabs(ByVal P As Single, ByVal A As Single) As Single
        Pabs = P - (A * 0.120482F)
    End Function
    ''' <summary>
    ''' Opens the archive, binds the shared binreader to it and reads the header from offset 0,
    ''' leaving the stream at the first day's blocks. When the open fails, the user is told and
    ''' formexe.Arret is called.
    ''' </summary>
    Public Shared Sub Lit_Header()
        Dim I As Integer
        Dim s As String
        Dim result As MsgBoxResult
        Try
            ' File.Open with only a mode opens for read and write with no sharing, so other
            ' programs cannot open the file while F_S holds it.
            F_S = File.Open(METEO_COPY, FileMode.Open)
        Catch ex As Exception
            result = MsgBox("Problème : " & vbCr & "Le fichier est indisponible data2sql.wlk " & vbCr & "Vous pouvez choisir un autre fichier" & vbCr & " voulez-vous continuer ?", MsgBoxStyle.Critical, "Lecture fichier")
            formexe.Arret()
        End Try
        binreader = New BinaryReader(F_S)
        If IsNothing(binreader.BaseStream) Then
            Exit Sub
        End If
        binreader.BaseStream.Seek(0, SeekOrigin.Begin)
        headerblock = New _HEADERBLOCK()
        ReDim headerblock.idCode(15)
        headerblock.totalRecords = New Integer
        ReDim headerblock.dayIndex(32)
        s = ""

        ' ReadChar decodes with the reader's default UTF-8, so ASCII identifiers take one byte per
        ' char.
        For I = 0 To 15
            headerblock.idCode(I) = binreader.ReadChar()
            s = s & headerblock.idCode(I)
        Next I
        headerblock.totalRecords = binreader.ReadInt32
        For I = 0 To 31
            Try
                headerblock.dayIndex(I).recordsInDay = binreader.ReadUInt16
                headerblock.dayIndex(I).startPos = binreader.ReadInt16
                headerblock.dayIndex(I).reserved2 = binreader.ReadUInt16
                headerblock.dayIndex(I).TstampJour = CDec(TStampDayInit) + CDec((((I - 1) * 86400)))
            Catch ex As Exception
            End Try

        Next

    End Sub
    ''' <summary>
    ''' Reads the day's two 88-byte summary blocks in file order; zz is not used. Each block is read
    ''' only when its type byte matches, 2 for the first and 3 for the second. On a mismatch only
    ''' that one byte is consumed, so the next read starts at the following byte. A read error
    ''' inside a block leaves its remaining fields at zero and moves on.
    ''' </summary>
    Private Shared Sub lit_DailySummary1(ByVal zz As Integer)
        Dim I As Integer
        Sum_Packtime = 0
        dailysummary1 = New _DAILYSUMMARY1()
        ' Arrays are sized here because the structures are recreated each call and New does not
        ' allocate them.
        ReDim dailysummary1.timeValues(28)
        dailysummary2 = New _DAILYSUMMARY2
        ReDim dailysummary2.timeValues(14)
        ReDim dailysummary2.dirBins(23)
        ReDim dailysummary2.Reserved2(10)

        If IsNothing(binreader.BaseStream) Then
            Exit Sub
        End If
        Try
            dailysummary1.dataType = binreader.ReadByte
            If dailysummary1.dataType <> 2 Then

            Else
                dailysummary1.reserved = binreader.ReadByte
                dailysummary1.dataSpan = binreader.ReadInt16
                dailysummary1.hiOutTemp = F2C(binreader.ReadInt16 / 10)
                dailysummary1.lowOutTemp = F2C(binreader.ReadInt16 / 10)
                dailysummary1.hiInTemp = F2C(binreader.ReadInt16 / 10)
                dailysummary1.lowInTemp = F2C(binreader.ReadInt16 / 10)
                dailysummary1.avgOutTemp = F2C(binreader.ReadInt16 / 10)
                dailysummary1.avgInTemp = F2C(binreader.ReadInt16 / 10)
                dailysummary1.hiChill = F2C(binreader.ReadInt16 / 10)
                dailysummary1.lowChill = F2C(binreader.ReadInt16 / 10)
                dailysummary1.hiDew = F2C(binreader.ReadInt16 / 10)
                dailysummary1.lowDew = F2C(binreader.ReadInt16 / 10)
                dailysummary1.avgChill = F2C(binreader.ReadInt16 / 10)
                dailysummary1.avgDew = F2C(binreader.ReadInt16 / 10)

                dailysummary1.hiOutHum = binreader.ReadInt16
                dailysummary1.lowOutHum = binreader.ReadInt16
                dailysummary1.hiInHum = binreader.ReadInt16
                dailysummary1.lowInHum = binreader.ReadInt16
                dailysummary1.avgOutHum = binreader.ReadInt16

                dailysummary1.hiBar = Hg2hPa(binreader.ReadInt16)
                dailysummary1.lowBar = Hg2hPa(binreader.ReadInt16)
                dailysummary1.avgBar = Hg2hPa(binreader.ReadInt16)

                ' Raw speed is divided by 16 and rounded to one decimal: raw 160 gives 10.0.
                dailysummary1.hiSpeed = Math.Round((binreader.ReadInt16 / 16.0F), 1)
                dailysummary1.avgSpeed = Math.Round(binreader.ReadInt16 / 16.0F, 1) 'encore un coeff 16 ?
                dailysummary1.dailyWindRunTotal = binreader.ReadInt16 * 0.16

                dailysummary1.hi10MinSpeed = Math.Round(binreader.ReadInt16 / 16.0F, 1)
                dailysummary1.dirHiSpeed = binreader.ReadByte
                dailysummary1.hi10MinDir = binreader.ReadByte

                ' The rain raw value goes through In2cm and is then divided by 1000; the rate is
                ' divided by 100.
                dailysummary1.dailyRainTotal = (In2cm(binreader.ReadInt16)) / 1000
                dailysummary1.hiRainRate = In2cm(binreader.ReadInt16) / 100

                dailysummary1.dailyUVDose = binreader.ReadInt16
                dailysummary1.hiUV = binreader.ReadByte

                For I = 0 To 26
                    dailysummary1.timeValues(I) = binreader.ReadByte
                Next I

            End If
        Catch ex As Exception
        End Try

        Try
            dailysummary2.dataType = binreader.ReadByte
            If dailysummary2.dataType <> 3 Then

            Else
                dailysummary2.reserved = binreader.ReadByte
                dailysummary2.todaysWeather = binreader.ReadUInt16
                dailysummary2.numWindPackets = binreader.ReadInt16
                dailysummary2.hiSolar = binreader.ReadInt16
                ' The Int16 field takes the tenths value rounded by VB's round-half-to-even: raw
                ' 125 gives 12.5, stored as 12.
                dailysummary2.dailySolarEnergy = binreader.ReadInt16 / 10
                dailysummary2.minSunlight = binreader.ReadInt16
                dailysummary2.dailyETTotal = binreader.ReadInt16 / 10
                dailysummary2.hiHeat = F2C(binreader.ReadInt16 / 10)
                dailysummary2.lowHeat = F2C(binreader.ReadInt16 / 10)
                dailysummary2.avgHeat = F2C(binreader.ReadInt16 / 10)
                dailysummary2.hiTHSW = F2C(binreader.ReadInt16 / 10)
                dailysummary2.lowTHSW = F2C(binreader.ReadInt16 / 10)
                dailysummary2.hiTHW = F2C(binreader.ReadInt16 / 10)
                dailysummary2.lowTHW = F2C(binreader.ReadInt16 / 10)
                ' Degree-day totals go through F2C and then Math.Abs, so a negative result is
                ' stored as its magnitude.
                dailysummary2.integratedHeatDD65 = Math.Abs(F2C(binreader.ReadInt16 / 10))
                dailysummary2.hiWetBulb = F2C(binreader.ReadInt16 / 10)
                dailysummary2.lowWetBulb = F2C(binreader.ReadInt16 / 10)
                dailysummary2.avgWetBulb = F2C(binreader.ReadInt16 / 10)

                For I = 0 To 23
                    dailysummary2.dirBins(I) = binreader.ReadByte
                Next I

                For I = 0 To 14
                    dailysummary2.timeValues(I) = binreader.ReadByte
                Next I
                dailysummary2.integratedCoolDD65 = Math.Abs(F2C(binreader.ReadInt16 / 10))

                For I = 0 To 10
                    dailysummary2.Reserved2(I) = binreader.ReadByte
                Next I
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Divides by 2.54 and rounds to two decimals: 254 gives 100.
    ''' </summary>
    Private Shared Function In2mbar(ByVal Inch As Single) As Double
        In2mbar = CSng(Math.Round(Inch / 2.54F, 2))
    End Function
    ''' <summary>
    ''' Decodes the day's interval records, each 88 bytes, into DataRecord(1) upward and hands each
    ''' one to calculs straight away. The day's count includes the two summary blocks, so
    ''' recordsInDay 290 yields 288 records. It stops early when DB.db sets retry or clears running.
    ''' </summary>
    Private Shared Sub lit_DATARECORD(ByVal nbDataRec As Integer, ByVal zz As Integer)
        Dim I, A As Integer
        Dim D2, D1 As Integer
        Dim ET As Single
        Try
            For I = 1 To nbDataRec - 2
                If retry = True Then
                    Exit Sub
                End If
                ' Preserve keeps earlier slots so that DataRecord(I - 1) stays available for the
                ' fallbacks below.
                ReDim Preserve DataRecord(I)
                With DataRecord(I)
                    .vp2 = True  'capteur vp2
                    ReDim .leafTemp(3)
                    ReDim .newSensors(5)
                    ReDim .soilTemp(5)
                    ReDim .soilMoisture(5)
                    ReDim .leafWetness(3)
                    ReDim .extraTemp(6)
                    ReDim .extraHum(6)
                    Try
                        .dataType = binreader.ReadByte
                        ' A record whose type is not 1 is skipped after consuming only its type
                        ' byte.
                        If .dataType <> 1 Then
                            GoTo suivant
                        End If
                        '************** champs normaux VP2 ***********************
                        .archiveInterval = (60 / binreader.ReadByte)
                        If .archiveInterval = 0 Then
                            .archiveInterval = 12
                        End If
                        .iconFlags = binreader.ReadByte
                        .moreFlags = binreader.ReadByte
                        packedtime = CULng(binreader.ReadInt16)
                        Sum_Packtime = CDec(packedtime) * 60   'toutes les minutes
                        ' Record time is the day start plus the raw minute count times 60: raw 90
                        ' adds 5400 seconds.
                        .packedTime = CDec(headerblock.dayIndex(zz).TstampJour) + CDec(Sum_Packtime)
                        .recdate = Ts2Dat(.packedTime)
                        .recdateTZ = Ts2DatTZ(.packedTime)
                        ' Raw values are in tenths. Anything below -100 (-10.0 before F2C) is
                        ' treated as invalid and takes the previous record's value, or 0 for the
                        ' day's first record. The same rule is applied to the high and low
                        ' readings.
                        D2 = binreader.ReadInt16 'On réserve le tempextérieur
                        If D2 < -100 Then
                            If I > 1 Then
                                .outsideTemp = DataRecord(I - 1).outsideTemp
                            Else
                                .outsideTemp = 0
                            End If
                        Else
                            .outsideTemp = DB.db.F2C(D2 / 10)
                        End If
                        D2 = binreader.ReadInt16 'On réserve le tempextérieur
                        If D2 < -100 Then
                            If I > 1 Then
                                .hiOutsideTemp = DataRecord(I - 1).hiOutsideTemp
                            Else
                                .hiOutsideTemp = 0
                            End If
                        Else
                            .hiOutsideTemp = DB.db.F2C(D2 / 10)
                        End If
                        D2 = binreader.ReadInt16 'On réserve le tempextérieur
                        If D2 < -100 Then
                            If I > 1 Then
                                .lowOutsideTemp = DataRecord(I - 1).lowOutsideTemp
                            Else
                                .lowOutsideTemp = 0
                            End If
                        Else
                            .lowOutsideTemp = DB.db.F2C(D2 / 10)
                        End If

                        .insideTemp = DB.db.F2C(binreader.ReadInt16 / 10)
                        .sealevelpressure = DB.db.Hg2hPa(binreader.ReadInt16)
                        .outsideHum = binreader.ReadInt16 / 10
                        If .outsideHum < 0 Then
                            ' A negative humidity falls back to DB.db.Old_datarecord, not to the
                            ' previous record in this array.
                            .outsideHum = DB.db.Old_datarecord.outsideHum
                        End If
                        .insideHum = binreader.ReadInt16 / 10

                        ' Both raw rain words are read before decoding, so the stream order is the
                        ' amount and then the rate; Pluie decodes each.
                        D1 = binreader.ReadInt16
                        D2 = binreader.ReadInt16
                        .rain = Pluie(D1)
                        .hiRainRate = (Pluie(D2)) / 12.7
                        .windSpeed = binreader.ReadInt16
                        .hiWindSpeed = binreader.ReadInt16
                        ' The scaling is applied once, as the record is read; raw 25 becomes 4.
                        .windSpeed = .windSpeed * 0.16
                        .hiWindSpeed = .hiWindSpeed * 0.16
                        Winddir = binreader.ReadByte
                        .hiWindDirection = binreader.ReadByte
                        .numWindSamples = binreader.ReadInt16
                        ' Negative radiation readings, and below UV bytes above 150 (over 15.0
                        ' after dividing by 10), take the previous record's value or 0 for the
                        ' first record.
                        .solarRad = binreader.ReadInt16
                        If .solarRad < 0 Then
                            If I > 1 Then
                                .solarRad = DataRecord(I - 1).solarRad
                            Else
                                .solarRad = 0
                            End If
                        End If
                        .hisolarRad = binreader.ReadInt16
                        If .hisolarRad < 0 Then
                            If I > 1 Then
                                .hisolarRad = DataRecord(I - 1).hisolarRad
                            Else
                                .hisolarRad = 0
                            End If
                        End If

                        .UV = binreader.ReadByte / 10
                        If .UV > 15 Then
                            If I > 1 Then
                                .UV = DataRecord(I - 1).UV
                            Else
                                .UV = 0
                            End If
                        End If
                        .hiUV = binreader.ReadByte / 10
                        If .hiUV > 15 Then
                            If I > 1 Then
                                .hiUV = DataRecord(I - 1).hiUV
                            Else
                                .hiUV = 0
                            End If
                        End If

                        ' Copied from the day's second summary, so every record of a day carries
                        ' the same THSW and THW extremes.
                        .hiTHSW = dailysummary2.hiTHSW
                        .lowTHSW = dailysummary2.lowTHSW
                        .hiTHW = dailysummary2.hiTHW
                        .lowTHW = dailysummary2.lowTHW


                        For A = 0 To 3
                            ' Temperature-type sensor bytes are offset by 90: a byte of 0 becomes
                            ' -90.
                            .leafTemp(A) = binreader.ReadByte - 90 'non utilisée avec écran
                        Next A
                        .extraRad = binreader.ReadInt16 'est 0 tous les 30 0ct 2011 Uv hiR et heatind
                        For A = 0 To 5
                            .newSensors(A) = binreader.ReadInt16 'toujours 0
                        Next A
                        .forecast = binreader.ReadByte

                        ET = binreader.ReadByte
                        ' A zero byte leaves ET at its default; otherwise the byte is multiplied
                        ' by 0.0254.
                        If ET > 0 Then
                            .ET = (ET * 0.0254)
                        End If
                        'ET correction console est nulle !!!
                        For A = 0 To 5
                            .soilTemp(A) = binreader.ReadByte - 90 'pas de sondes dans sol 
                        Next A
                        For A = 0 To 5
                            .soilMoisture(A) = binreader.ReadByte
                        Next A
                        For A = 0 To 3
                            .leafWetness(A) = binreader.ReadByte
                        Next A
                        For A = 0 To 6 'pas utilisé ts sorties à zéro
                            .extraTemp(A) = binreader.ReadByte - 90 'pas de sondes dans sol ** sorties ext inutilisées
                        Next A
                        For A = 0 To 6
                            .extraHum(A) = binreader.ReadByte 'pas de sondes dans indoor/outdoor inutilisées
                        Next A
                        ' calculs must run in the same iteration because it reads the shared
                        ' Winddir just set for this record.
                        MaJ_textB()
                        calculs(I, zz)
                    Catch ex As Exception
                        ' While running stays true, a failed record is abandoned and the loop
                        ' moves to the next one; otherwise the whole read stops.
                        If DB.db.running Then
                        Else
                            Exit Sub
                        End If
                    End Try
suivant:
                    If Not DB.db.running Then
                        Exit Sub
                    End If

                    ' Lets the form repaint and handle clicks between records.
                    Application.DoEvents()

                End With
            Next I
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The raw word's range selects a base to subtract and a multiplier, with the result rounded to
    ''' one decimal. Examples: 24676 gives 100 times 0.1 = 10.0, 12300 gives 12, 8200 gives 1.6, and
    ''' 4100 gives 1.016, shown as 1.0. A value of 10 in the lowest range gives 25.4, and zero or
    ''' negative gives 0.
    ''' </summary>
    Private Shared Function Pluie(ByVal LaPluie As Short) As Single
        Dim tipsize As Single = 0.0
        Select Case LaPluie
            Case 24576 To 32767
                tipsize = 0.1
                Pluie = Math.Round(((LaPluie - 24576) * tipsize), 1)
            Case 12288 To 24575
                tipsize = 1
                Pluie = Math.Round(((LaPluie - 12288) * tipsize), 1)
            Case 8192 To 12287
                tipsize = 0.2
                Pluie = Math.Round(((LaPluie - 8192) * tipsize), 1)
            Case 4096 To 8191
                tipsize = 0.254
                Pluie = Math.Round(((LaPluie - 4096) * tipsize), 1)
            Case 1 To 4095
                tipsize = 2.54
                Pluie = Math.Round(((LaPluie) * tipsize), 1)
            Case Else
                Pluie = 0.0
        End Select
    End Function
    ''' <summary>
    ''' Pushes DataRecord(zy) to the database; zz is not used. yy is set to zy, so the loop runs for
    ''' that single index. A record at or before LastDBTstamp is left alone. On the first new record
    ''' after Reprise, recup_minmax runs once. Channel fields are then filled from the raw sensor
    ''' arrays, the form is refreshed, and the record goes through Calcul_standards, scharge_DB and
    ''' Traite_MinMax.
    ''' </summary>
    Private Shared Function calculs(ByVal zy As Integer, ByVal zz As Integer) As Object
        yy = zy
        If zy = 1 Then yy = 1
        For C = yy To zy 'on traite les enregistrements venus du Vp2 après lastDBtimestamp
            If yy < 1 Then yy = 1
            With DataRecord(C)
                Try
                    If LastDBTstamp >= .packedTime Then Return True 'ne met pas à jour si anciens data connus
                    If Reprise Then
                        Reprise = False
                        recup_minmax()
                    End If
                    DataRecordLive = .packedTime
                    .ch1temperature = F2C(.extraTemp(0))
                    .ch1humidity = .extraHum(0)
                    .ch2temperature = F2C(.extraTemp(1))
                    .ch2humidity = .extraHum(1)
                    .ch3temperature = F2C(.extraTemp(2))
                    .ch3humidity = .extraHum(2)

                    .soil1temperature = F2C(.soilTemp(0))
                    .soil1moisture = .soilMoisture(0)
                    .leaf1Wetness = .leafWetness(0)
                    .soil2temperature = F2C(.soilTemp(1))
                    .soil2moisture = .soilMoisture(1)
                    .leaf2Wetness = .leafWetness(1)
                    .soil3temperature = F2C(.soilTemp(2))
                    .soil3moisture = .soilMoisture(2)
                    .leaf3Wetness = .leafWetness(2)
                    .soil4temperature = F2C(.soilTemp(3))
                    .soil4moisture = .soilMoisture(3)

                    Select Case Winddir
                        Case 0 To 15
                            ' Direction bytes 0 to 15 are sixteenths of a circle: 4 gives 90. 255
                            ' keeps the previous direction, and any other value leaves
                            ' windDirection unchanged.
                            .windDirection = (Winddir * 22.5)
                        Case Is = 255
                            .windDirection = Old_datarecord.windDirection
                    End Select
                    MaJ_textB()
                    Affiche_Data()

                    ' The record is sent only if it is newer than TstampInit, which is advanced
                    ' after every successful load.
                    If DataRecord(zy).packedTime > CInt(TstampInit) Then ' test supplémentaire
                        '********** Envoi à la DB *********
                        DB.db.DataRecord = DataRecord(zy)
                        If Calcul_standards() = False Then
                            formexe.Attente_DB()
                            ' Lowering C before Next brings it back to zy, so after
                            ' formexe.Attente_DB the same record is tried again. This repeats
                            ' until all three steps succeed; an exception instead logs and
                            ' abandons the record.
                            C = C - 1
                            GoTo suivant
                        End If
                        If Not scharge_DB() Then
                            ' retry also makes lit_DATARECORD stop at its next record once this
                            ' call returns.
                            retry = True
                            formexe.Attente_DB()
                            C = C - 1
                            GoTo suivant
                        End If
                        If Not Traite_MinMax() Then
                            formexe.Attente_DB()
                            C = C - 1
                            GoTo suivant
                        End If
                        FinCharge()

                        If formexe.LogDet = True Then log("enreg " & .recdateTZ.ToString & " " & Now.TimeOfDay.ToString)
                        If (DB.db.LastDBTstamp < .packedTime) Then DB.db.Recup_jour = False 'si chargement récent
                        If DB.db.HS = True Then
                            Application.Exit()
                        End If
                        ' Advancing both pointers here is what makes later records with an equal
                        ' or older time be skipped.
                        TstampInit = .packedTime 'mise à jour pointeur prochain enreg
                        LastDBTstamp = .packedTime
                        MaJ_textB()
                    End If
                Catch ex As Exception
                    log(LastDBTstamp & " " & .packedTime & " " & .recdateTZ.ToString & "  err" & vbCr & vbCr & ex.ToString)
                End Try
suivant:
            End With
            yy = zy
        Next
        Return True
    End Function
    ''' <summary>
    ''' Shows the values held in DB.db.Old_datarecord, not the record just decoded here.
    ''' </summary>
    Private Shared Sub Affiche_Data()
        formexe.ABaro.Text = VN(Old_datarecord.sealevelpressure).ToString
        formexe.AGust.Text = Old_datarecord.hiWindSpeed.ToString
        formexe.AWind.Text = Old_datarecord.windSpeed.ToString
        formexe.ADir.Text = Old_datarecord.windDirection.ToString
        formexe.Auv.Text = Old_datarecord.UV.ToString
        formexe.ARad.Text = Old_datarecord.solarRad.ToString
        formexe.APlu.Text = Old_datarecord.rain.ToString
        formexe.APluJ.Text = Old_datarecord.rain_daily.ToString
        formexe.ATemp.Text = Old_datarecord.outsideTemp.ToString
        formexe.AHum.Text = Old_datarecord.outsideHum.ToString
        formexe.VPLastDBTS.Text = Old_datarecord.packedTime.ToString
        formexe.VPLastDBRecTZ.Text = Old_datarecord.recdateTZ.ToString
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Shows the last loaded timestamp both raw and formatted through Ts2DatTZ.
    ''' </summary>
    Private Shared Sub MaJ_textB()

        formexe.VPLastDBTS.Text = LastDBTstamp.ToString
        formexe.VPLastDBRecTZ.Text = Ts2DatTZ(LastDBTstamp).ToString
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Val takes the leading number of the string; one hour is added when the resulting time falls
    ''' in daylight saving time.
    ''' </summary>
    Public Shared Function UnixToTime(ByVal strUnixTime As String) As Date
        UnixToTime = DateAdd(DateInterval.Second, Val(strUnixTime), #1/1/1970#)
        If UnixToTime.IsDaylightSavingTime Then UnixToTime = DateAdd(DateInterval.Hour, 1, UnixToTime)
    End Function
    ''' <summary>
    ''' The date is taken as local and converted to UTC before counting from the 1970 base. With a
    ''' local offset of one hour, the result is 3600 less than Dat2Ts gives for the same clock time.
    ''' </summary>
    Private Shared Function BaseTimestamp(ByVal currentDate As Date) As ULong
        Dim currentDateUtc As New Date
        Dim td As TimeSpan
        currentDateUtc = currentDate.ToUniversalTime
        Dim basedate = New DateTime(1970, 1, 1, 0, 0, 0) ' base Vantage db
        td = currentDateUtc - basedate
        Return td.TotalSeconds
    End Function
    ''' <summary>
    ''' Runs one pass over the archive, or releases the file when running is false. The pass reads
    ''' the header, then walks the 32 day entries in file order. Days with no records are passed
    ''' over. Days starting at or after TStampDayInit are decoded, and older days are read past, so
    ''' the stream stays at the next day's first block.
    ''' </summary>
    Private Shared Sub LitVP2()
        If Not running Then
            binreader.Close()
            F_S.Dispose()
            binreader = Nothing
            Exit Sub
        End If

        Dim I As Integer
        Dim NB_REC As UShort
        Try
            Try

                If Not TestTS1() Then
                    formexe.Attente_DB()
                End If

                ' Records at or before this stamp are ignored by calculs, so the pass resumes
                ' after what the database already holds.
                LastDBTstamp = TstampInit
            Catch ex As Exception
            End Try

            Lit_Header()
            formexe.MaJ_textF()
            For I = 0 To 31
                If headerblock.dayIndex(I).recordsInDay <> 0 Then
                    If headerblock.dayIndex(I).TstampJour >= TStampDayInit Then  'day index jour 1 à 32
                        NB_REC = headerblock.dayIndex(I).recordsInDay
                        lit_DailySummary1(I)
                        lit_DATARECORD(NB_REC, I)
                    Else
                        ' The day's two summaries and its interval records, 88 bytes each.
                        Dim blocks As Byte() = binreader.ReadBytes(headerblock.dayIndex(I).recordsInDay * 88)
                        ' dayIndex has 33 slots after the ReDim, so I + 1 stays in range at I = 31
                        ' and reads the unfilled slot 32.
                        log("Nb rec" & I & " erreur  ts jour " & headerblock.dayIndex(I + 1).TstampJour & "init " & TStampDayInit & vbCr)
                    End If
                End If
            Next

        Catch ex As Exception
            log("Nb rec" & ex.ToString)
        End Try
    End Sub
End Class
