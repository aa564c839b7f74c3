Imports System
Imports System.Security.Permissions
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.VisualBasic.Devices
Imports System.Math

''' <summary>
''' All state is Shared, so one set of daily statistics exists per process. DailyCalc must run
''' before Solar each day, because Solar reads RangDuJour, Lr and EOT from it.
''' </summary>
Public Class MySunCalc

    Shared Public minute_Soleil As Integer
    Shared Public jourensoleille As Int16

    Private Shared DECL As Single
    Private Shared TC As Single

    Shared Public hSoleilJour As Single
    Shared Public solar_energy As Single
    Shared Public energy_day As Single
    Public Shared total_radiation As Single
    Public Shared Solarrad_Avg As Single

    Shared I_rad As Integer
    Private Shared RangDuJour As Integer

    Private Shared EOT As Double
    Private Shared C As Double
    Private Shared R As Double
    Private Shared L As Double
    Private Shared Lr As Double
    Private Shared LT As Integer



    ''' <summary>
    ''' The daily accumulators are reset before the Db.running check, so they are cleared even when
    ''' the day-of-year terms are not recomputed.
    ''' </summary>
    Public Shared Function DailyCalc(ByVal tstamp As ULong) As Boolean


        'reinit all daily solar variables
        hSoleilJour = 0F
        solar_energy = 0F
        total_radiation = 0F
        I_rad = 0
        minute_Soleil = 0
        Solarrad_Avg = 0F
        energy_day = 0F
        Solarrad_Avg = 0F
        jourensoleille = 0

        Dim sTimeStamp As New DateTime(1970, 1, 1)
        ' tstamp is seconds since 1970-01-01. No time-zone conversion is applied, so the hour and
        ' day come from the timestamp's own clock.
        Dim mday As DateTime = sTimeStamp.AddSeconds(tstamp)

        If Db.running = False Then Return True

        ' Jan 1 of the current year.
        Dim time_year_start As New DateTime(mday.Year, 1, 1)
        ' The current date.
        Dim time_now As New DateTime(mday.Year, mday.Month, mday.Day)

        ' RangDuJour of the current time (day of year).
        RangDuJour = CInt(DateDiff(DateInterval.Day, time_year_start, mday,
            FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1)

        'Twice the mean anomaly (radians)
        Dim g As Double = 2 * Deg2rad(357 + (0.9856 * RangDuJour))
        'Equation of Center
        C = (1.914 * Sin(Deg2rad(357 + 0.9856 * RangDuJour))) + (0.02 * Sin(g))
        'Ecliptic longitude (degrees)
        Dim G2 As Double = 280 + C + (0.9856 * RangDuJour)

        ' Kept in radians because Solar takes its sine for the declination.
        Lr = Deg2rad(G2)

        'Reduction to the equator
        R = (-2.465 * Sin(2 * Deg2rad(280 + C + (0.9856 * RangDuJour)))) + (0.053 * Sin(4 * Deg2rad(280 + C + (0.9856 * RangDuJour))))
        'Equation of time (minutes)
        EOT = (C + R) * 4

        Return True
    End Function

    ''' <summary>
    ''' Called once per sample. Pas is added to the minute count, so it must be the sample interval
    ''' in minutes.
    ''' </summary>
    Public Shared Function Solar(ByVal tstamp As ULong, solarRad As Single, Pas As Integer) As Boolean

        Dim sTimeStamp As New DateTime(1970, 1, 1)
        Dim mday As DateTime = sTimeStamp.AddSeconds(tstamp)

        'récuperer Date du jour depuis timestamp

        ' Local Time (minutes)
        LT = (mday.Hour * 60) + mday.Minute


        'NB correction tiendrait compte de l'heure d'été (DST)

        Try

            'I intensite solar  W/m²
            'Cumulée ' W/m2 * SAMPLING_INTVAL*60 sec
            If solarRad > 0 Then
                ' Only positive readings are counted and summed.
                I_rad = I_rad + 1
                total_radiation += solarRad
                'Cumulé energy soleil

                solar_energy += (solarRad * Pas)

            End If

            'Declination (radians)
            DECL = CSng(Asin(0.3978 * Sin(Lr)))
            Dim Declination As Single = CSng(Rad2Deg(DECL))
            ' The sun moves 4 minutes per degree of longitude. For example, a longitude of 2 gives
            ' TC = 8 minutes.
            TC = 4 * Db.I_Longitude
            ' Local Solar Time
            '	Réf : http://www.pveducation.org/pvcdrom/properties-of-sunlight/the-suns-position

            'Local Solar Time == local time with Daylight savings time corrected for longitude and azimuth.
            Dim LTC As Double = LT + TC + EOT
            ' This is local solar time in hours. At 14.0 h the hour angle is 15 * (12 - 14) = -30
            ' degrees.
            Dim lsh As Double = LTC / 60


            ' Hour Angle
            Dim HRA As Double = 15 * (12 - lsh)
            ' Calculate Zenith Angle
            Dim Ps1 As Double = Sin(Deg2rad(Db.I_Latitude)) * Sin(CDbl(DECL))
            Dim Ps2 As Double = Cos(Deg2rad(Db.I_Latitude)) * Cos(CDbl(DECL)) * Cos(Deg2rad(HRA))
            ' PSI is the sine of the elevation. Outside [-1, 1], Asin gives NaN, and the NaN >= 0
            ' test below is False, so the sample is skipped.
            Dim PSI As Double = Ps1 + Ps2

            ' Zenith
            Dim Zenith As Double = Rad2Deg(Acos(PSI))

            ' Elevation angle is the vertical angle between the horizon and the solar-disc when it is at or above the horizon.
            Dim Elevation_Angle As Double = Asin(Ps1 + Ps2)
            Dim Elevation_Angle2 As Double = Rad2Deg(Elevation_Angle)
            ' Extraterrestrial Radiation
            If Elevation_Angle >= 0 Then

                'M.J. Møller formula: (http://agrsci.dk/Centers/CBAIM/Tools/ra/)
                'Constants in this formula
                'Ec = 1367 W m-2
                'a = 0.8
                'k = 0.3
                'Da = 365.25 days

                'Angle ao between the earth centre and the sun (degrees)
                Dim ao As Double = (RangDuJour - 2.7206) * 360
                ' On day 1: (1 - 2.7206) * 360 / 365.25 = -1.696 degrees, so ra is about 1.0334
                ' and about 1413 W/m² after the next step.
                ao = ao / 365.25
                ao = Cos(Deg2rad(ao))
                Dim ra As Double = 1 + (0.0334 * ao)
                'Extraterrestrial solar radiation at the top of the earth atmosphere
                Dim Ec As Double = 1367
                ra = ra * Ec

                '*************************************
                '*  calc some hourly transition values
                '*************************************

                Dim altitude As Integer = CInt(Db.I_Altitude)
                'ltranscoeff
                Dim zenith_atm_rad As Double = Deg2rad(90) - Elevation_Angle
                'ltranscoeff
                Dim zenith_atm_deg As Double = Rad2Deg(zenith_atm_rad)
                'm
                Dim sec_z As Double = 1 / Cos(zenith_atm_rad)
                'p
                Dim correction As Double = sec_z * Math.E ^ (-altitude / 8200)
                'tb clear sky value
                Dim trans_clear As Double = 0.8 ^ correction

                '*************************************************************
                '*  calculate the a coefficient component of albedo transition
                '*************************************************************

                'tc
                Dim direct_transmission As Double = trans_clear * ra * Cos(zenith_atm_rad)
                'td
                Dim diffuse_transmission As Double = 0.3 * (1.0 - trans_clear) * ra * Cos(zenith_atm_rad)
                'te
                Dim transmission As Double = direct_transmission + diffuse_transmission

                If transmission > 0.0 Then

                    Dim addr As String = "ff"

                    ' Only the middle factor feeds the sunshine threshold.
                    Dim transmission_for_0_ll As Double = transmission * 0.9280034630907561
                    Dim transmission_for_1_ll As Double = transmission * 0.7142265434573251
                    Dim transmission_for_2_ll As Double = transmission * 0.5173403734196433

                    ' The threshold is rounded to 0.1 W/m², and a reading must be strictly above
                    ' it to count.
                    Dim thr As Double = Math.Round(transmission_for_1_ll, 1)
                    If solarRad > thr Then
                        minute_Soleil += Pas
                    End If

                    ' For example, 450 sunny minutes gives 7.5 hours.
                    hSoleilJour = Math.Round(minute_Soleil / 60, 2)

                    ' Once set, the flag stays 1 until DailyCalc clears it. It is set when the
                    ' hours exceed 0.76 of MyDay.Length / 60.
                    If Math.Round(hSoleilJour / (MyDay.Length / 60), 2) > 0.76 Then
                        jourensoleille = 1
                    End If

                End If

            End If



        Catch exp As Exception
            'Vérifier
            Dim saddr As String = "ff"
        End Try


        Try
            Solarrad_Avg = Math.Round(total_radiation / (Db.DataRecord.archiveInterval * 24), 2)
            energy_day = Math.Round(((solar_energy / 1000) / 24), 2)

        Catch exp As Exception
            Dim saddr As String = "ff"
        End Try

        Return True

    End Function

End Class
