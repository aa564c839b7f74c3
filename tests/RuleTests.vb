''' <summary>The rules that loading rests on: the derived values, the archive reading, storing.</summary>
Public Class RuleTests
    ''' <summary>A data table made by the program (Yes to its question), connection open.</summary>
    Private Shared Sub NewTable(table As String)
        ' Fresh drops this table and its minimaxi table first, so NouvelleTable always starts from
        ' nothing. The creation runs on a separate STA thread because the program's forms and
        ' message boxes belong to the thread that shows them.
        Fresh(table)
        OnUiThread(Sub()
                       ' The timer must be running before NouvelleTable, because the program's
                       ' question blocks until something answers it. It is stopped afterwards so
                       ' later boxes on this thread are not answered without the test knowing.
                       Dim answering = Answer(DialogResult.Yes)
                       DB.Db.Connexion_DB()
                       Assert.True(DB.Db.NouvelleTable())
                       ' Later steps reuse the same DB.Db connection, so creating the table must
                       ' leave the shared reader closed.
                       Assert.True(DB.Db.Reader.IsClosed)
                       answering.Stop()
                   End Sub)
    End Sub

    ''' <summary>
    ''' Dates are yyyyMMddHHmm numbers, for example 202612011200 for 1 December 2026 at 12:00. The
    ''' local and TZ dates are set equal, and packedTime is derived from the TZ date through
    ''' Dat2TsTZ. High and low temperatures equal the current one, and heat index, THSW and soil
    ''' fields mirror temperature and humidity, so the min/max test can read them back.
    ''' </summary>
    Private Shared Function Record(recdateTZ As ULong, temp As Single, hum As Short, Optional wind As Single = 0, Optional rain As Single = 0) As DB.Db._DATARECORD
        Dim r As New DB.Db._DATARECORD
        r.recdateTZ = recdateTZ : r.recdate = recdateTZ
        r.packedTime = DB.Db.Dat2TsTZ(recdateTZ.ToString())
        r.outsideTemp = temp : r.hiOutsideTemp = temp : r.lowOutsideTemp = temp : r.outsideHum = hum
        r.insideTemp = 20 : r.insideHum = 50 : r.windSpeed = wind : r.rain = rain
        r.sealevelpressure = 1013.2F : r.archiveInterval = 12 : r.vp2 = True
        r.outheatindex = temp : r.lowTHSW = temp : r.soil1temperature = temp : r.soil1moisture = hum
        Return r
    End Function

    ''' <summary>
    ''' Calcul_standards works on the shared DataRecord, not on an argument. The result is therefore
    ''' read back from DB.Db.DataRecord rather than from r.
    ''' </summary>
    Private Shared Function Calculated(r As DB.Db._DATARECORD) As DB.Db._DATARECORD
        DB.Db.DataRecord = r
        DB.Db.DataRecordLive = r.packedTime
        Assert.True(DB.Db.Calcul_standards())
        Return DB.Db.DataRecord
    End Function

    <Fact>
    Public Sub DerivedValuesTakeTheirBranches()
        NewTable("t_calc")
        ' mild and humid: no wind chill, no heat index; heating degree days below 18 °C; hot inside
        Dim r = Record(202612011200UL, 8, 80, wind:=3)
        r.insideTemp = 30 : r.insideHum = 60
        r = Calculated(r)
        Assert.True(DB.Db.Reader.IsClosed)
        ' prose at 8 °C and 80% comes to 4.8. The min/max test later treats prose as the dew
        ' point.
        Assert.Equal(4.8F, r.prose, 1)
        Assert.Equal(38.8F, r.inheatindex, 1)
        Assert.Equal(8.0F, r.windchill)
        Assert.Equal(8.0F, r.outheatindex)
        ' Fresh sets TriggerHeat to 18. At 8 °C the heating increment is (18 - 8) / 12 / 24 = 10 /
        ' 288 ≈ 0.0347.
        Assert.Equal((18 - 8) / 12.0F / 24, r.degdaysheating, 4)
        Assert.Equal(0.0F, r.degdayscooling)
        ' Fresh sets Altitude to 100 m, so the barometer is the 1013.2 sea-level pressure brought
        ' down to station level. That is about 1001.2, the inverse of Prel.
        Assert.Equal(1001.2F, r.barometer, 1)
        ' cold and windy: wind chill
        Assert.Equal(-11.6F, Calculated(Record(202612011205UL, -5, 80, wind:=20)).windchill, 1)
        ' hot and humid: heat index above the temperature, cooling degree days above 25 °C
        r = Calculated(Record(202612011210UL, 30, 60))
        Assert.True(r.outheatindex > 30)
        ' TriggerCool is 25, so 30 °C gives (30 - 25) / 288 ≈ 0.0174.
        Assert.Equal((30 - 25) / 12.0F / 24, r.degdayscooling, 4)
        ' too dry for the heat index
        Assert.Equal(30.0F, Calculated(Record(202612011215UL, 30, 30)).outheatindex)
    End Sub

    <Fact>
    Public Sub TotalsRollOverWithDayMonthAndYear()
        NewTable("t_totals")
        ' The previous record is at 12:55 on 30 November. Its totals are 5, 20, 100 and 300 mm.
        Dim old = Record(202611301255UL, 10, 80)
        old.rain_daily = 5 : old.rain_monthly = 20 : old.rain_yearly = 100 : old.rain_total = 300
        old.windrundaily = 7 : old.degdaysheatingdaily = 1 : old.degdaysheatingmonthly = 10
        DB.Db.Old_datarecord = old
        Dim r = Calculated(Record(202611301300UL, 10, 80, rain:=1))
        ' The record is on the same day, so 1 mm is added to every total.
        Assert.Equal({6.0F, 21.0F, 101.0F, 301.0F}, {r.rain_daily, r.rain_monthly, r.rain_yearly, r.rain_total})
        Assert.Equal(1 + r.degdaysheating, r.degdaysheatingdaily, 4)

        ' Old_datarecord is set again so each case compares against the same 30 November record.
        DB.Db.Old_datarecord = old
        ' Crossing into 1 December restarts the daily and monthly totals at the current 1 mm. The
        ' yearly total goes on to 101.
        r = Calculated(Record(202612010005UL, 10, 80, rain:=1))
        Assert.Equal({1.0F, 1.0F, 101.0F}, {r.rain_daily, r.rain_monthly, r.rain_yearly})
        Assert.Equal(r.degdaysheating, r.degdaysheatingmonthly, 4)

        ' Moving the previous record to 31 December makes the next one cross a year, which also
        ' restarts the yearly total.
        old.recdateTZ = 202612311255UL
        DB.Db.Old_datarecord = old
        r = Calculated(Record(202701010005UL, 10, 80, rain:=1))
        Assert.Equal({1.0F, 1.0F, 1.0F}, {r.rain_daily, r.rain_monthly, r.rain_yearly})
    End Sub

    <Fact>
    Public Sub RainOfTheLastHourAndDay()
        NewTable("t_rain")
        Dim now = DB.Db.Dat2TsTZ("202612011200")
        ' The rows are 30 minutes, 2 hours and 25 hours (90000 s) before noon.
        Execute("insert into t_rain (tstamp, instantrain) values (" & now - 1800 & ", 2), (" & now - 7200 & ", 3), (" & now - 90000 & ", 4)")
        Dim r = Calculated(Record(202612011200UL, 10, 80, rain:=1))
        ' Only the 2 mm from 30 minutes ago plus the current 1 mm fall within the hour. Within 24
        ' hours it is 2 + 3 + 1 = 6, and the 4 mm from 25 hours ago is left out.
        Assert.Equal(3.0F, r.rain_1hour)
        Assert.Equal(6.0F, r.last24hrrain)
    End Sub

    <Theory>
    <InlineData(24580, 0.4F)>
    <InlineData(12290, 2.0F)>
    <InlineData(8197, 1.0F)>
    <InlineData(4100, 1.0F)>
    <InlineData(3, 7.6F)>
    <InlineData(0, 0.0F)>
    Public Sub RainCollectorBands(clicks As Short, mm As Single)
        ' Pluie is private and static, so CallPrivate is given the type and invokes it with no
        ' instance. The result is compared to two decimals.
        Assert.Equal(mm, CSng(CallPrivate(GetType(VP2SQL.VP2read), "Pluie", clicks)), 2)
    End Sub

    <Fact>
    Public Sub ReadingFallsBackOnInvalidValues()
        ' No table is created here, because StartLoading answers Yes when the program asks to
        ' create its tables.
        Fresh("t_fallback")
        Dim recs = Archive.Day(6)
        recs(1).OutTemp = -200      ' invalid temperature: the previous record's
        recs(2).Hum = -10           ' negative humidity: the last stored record's
        recs(3).UV = 200            ' UV over 15: the previous record's
        recs(4).Solar = -5          ' negative radiation: the previous record's
        recs(5).WindDir = 255       ' no direction: the last stored one
        recs(0).WindDir = 2
        ' The six records go into the December 2026 archive as day 1, at 00:05, 00:10 and so on.
        ' The at function below reads them by that minute.
        Archive.Write(Wlk("2026-12.wlk"), New Dictionary(Of Integer, Archive.Rec()) From {{1, recs}})
        ' Started saves the settings and shows the main window on this thread, so its Load reads
        ' them back before loading starts.
        OnUiThread(Sub()
                       Dim f = Started()
                       StartLoading(f)
                   End Sub)
        Dim at = Function(column As String, minute As Integer) CDbl(Scalar("select " & column & " from t_fallback where recdatetz = 2026120100" & minute.ToString("00")))
        Assert.Equal(10.0, at("outdoortemperature", 10))
        Assert.Equal(80.0, at("outdoorhumidity", 15))
        Assert.Equal(1.0, at("uvindex", 20))
        Assert.Equal(200.0, at("solarradiation", 25))
        Assert.Equal(90.0, at("winddir", 30))
        Assert.Equal(45.0, at("winddir", 5))
    End Sub

    <Fact>
    Public Sub ReadingTakesEveryRecordOfALongDay()
        Fresh("t_long")
        ' Day 1 holds 320 records one minute apart and day 2 holds 2. All 322 must be stored.
        Archive.Write(Wlk("2026-12.wlk"), New Dictionary(Of Integer, Archive.Rec()) From {{1, Archive.Day(320, interval:=1)}, {2, Archive.Day(2)}})
        OnUiThread(Sub()
                       Dim f = Started()
                       StartLoading(f)
                   End Sub)
        Assert.Equal(322L, Scalar("select count(*) from t_long"))
        Assert.Equal(202612020010L, Scalar("select max(recdatetz) from t_long"))
    End Sub

    <Fact>
    Public Sub StoringSkipsOlderAndInvalidRecords()
        NewTable("t_store")
        DB.Db.Connexion_DB()
        ' With the last stored stamp at 12:00, the 11:55 record counts as older.
        DB.Db.LastDBTstamp = DB.Db.Dat2TsTZ("202612011200")
        Dim store = Sub(r As DB.Db._DATARECORD)
                        DB.Db.DataRecord = r
                        Assert.True(DB.Db.Scharge_DB())
                    End Sub
        ' Each refused record still returns True, which the lambda asserts. Only the row count
        ' shows that nothing was written.
        store(Record(202612011155UL, 10, 80))
        store(Record(202612011205UL, Single.NaN, 80))
        store(Record(202612011210UL, 10, -1))
        Assert.Equal(0L, Scalar("select count(*) from t_store"))
        store(Record(202612011215UL, 10, 80))
        Assert.Equal(202612011215L, Scalar("select recdatetz from t_store"))
    End Sub

    <Fact>
    Public Sub MinMaxKeepsOneRowADay()
        ' The min/max table is named minimaxi plus the data table's name, here minimaxit_minmax.
        NewTable("t_minmax")
        DB.Db.Connexion_DB()
        Dim minmax = Sub(r As DB.Db._DATARECORD)
                         DB.Db.DataRecord = r
                         Assert.True(DB.Db.Traite_MinMax())
                     End Sub
        minmax(Record(202612010005UL, 10, 80))
        Assert.Equal(1L, Scalar("select count(*) from minimaxit_minmax"))
        ' Same day, so the existing row is updated. Its extremes become 4 and 12, and the
        ' maximum's time is taken from the 00:15 record.
        minmax(Record(202612010010UL, 4, 70))
        minmax(Record(202612010015UL, 12, 90))
        Assert.Equal(1L, Scalar("select count(*) from minimaxit_minmax"))
        Assert.Equal(4.0, CDbl(Scalar("select t_out_mini from minimaxit_minmax")))
        Assert.Equal(12.0, CDbl(Scalar("select t_out_maxi from minimaxit_minmax")))
        Assert.Equal(202612010015L, Scalar("select recdatetz_t_out_maxi from minimaxit_minmax"))
        Assert.Equal(4.0, CDbl(Scalar("select lowthsw from minimaxit_minmax")))
        Assert.Equal(90.0, CDbl(Scalar("select soil1moisture_maxi from minimaxit_minmax")))
        ' a restart carries on from the day's stored extremes
        DB.MinMax.CurrentRecord = Nothing
        Assert.True(DB.Db.recup_minmax())
        minmax(Record(202612010020UL, 8, 80))
        Assert.Equal({4.0, 12.0}, {CDbl(Scalar("select heat_mini from minimaxit_minmax")), CDbl(Scalar("select heat_maxi from minimaxit_minmax"))})
        ' A new day adds a second row rather than updating the first.
        minmax(Record(202612020005UL, 9, 80))
        Assert.Equal(2L, Scalar("select count(*) from minimaxit_minmax"))
        ' an update the database refuses (no dew point) is reported, not thrown
        OnUiThread(Sub()
                       Dim answering = Answer(DialogResult.OK)
                       Dim r = Record(202612030005UL, 9, 80)
                       r.prose = Single.NaN
                       DB.Db.DataRecord = r
                       Assert.False(DB.Db.Traite_MinMax())
                       answering.Stop()
                   End Sub)
        Assert.True(DB.Db.HS)
        ' HS is shared state and tests run one after another, so it is reset here.
        DB.Db.HS = False
    End Sub

    <Fact>
    Public Sub Conversions()
        Assert.Equal(0.0F, DB.Db.F2C(32))
        Assert.Equal(18.3F, DB.Db.F2C(65))
        ' 29920 is read as thousandths of inHg: 29.92 inHg ≈ 1013.2 hPa.
        Assert.Equal(1013.2, DB.Db.Hg2hPa(29920), 1)
        Assert.Equal(2.54, DB.Db.In2cm(1), 2)
        ' 1000 hPa at station level, 100 m up, gives 1012.05 at sea level. Barom turns it back
        ' into 1000.
        Assert.Equal(1012.05F, DB.Db.Prel(1000, 100), 2)
        Assert.Equal(1000.0F, DB.Db.Barom(DB.Db.Prel(1000, 100), 100), 2)
        Assert.Equal(1796085000UL, DB.Db.Dat2TsTZ("202612010030"))
        Assert.Equal("202612010030", DB.Db.TimestampToDate(1796085000UL))
        Assert.Equal(1, VP2SQL.Module1.HeureEte(1796085000UI))
    End Sub

    <Fact>
    Public Sub MoonAge()
        ' new moon 2000-01-06 18:14 UTC, full moon 2000-01-21 04:40 UTC
        Dim age = DB.Db.Moon(947182440UL)
        Assert.True(age < 1 OrElse age > 28.5, age.ToString())
        ' With zero decimals both values are rounded first, so any age that rounds to 15 passes.
        Assert.Equal(14.8, DB.Db.Moon(948429600UL), 0)
    End Sub
End Class
