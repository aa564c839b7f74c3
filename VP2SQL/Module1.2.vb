Partial Module Module1

    Public Structure HRec
        Dim unused As UInteger
        Dim Data1 As UInteger
        Dim PAbs As Single
        Dim Vent As Single
        Dim DirV As UInteger
        Dim PlujaR As Single
        Dim TempI As Single
        Dim TempO As Single
        Dim HumI As UShort
        Dim HumO As UShort
    End Structure

    Public Structure TSDates
        Public TSEte As UInteger
        Public TSHiver As UInteger
    End Structure

    Public I_VERSION As String = "1.0.0.10"
    Public nb As Short
    ''' <summary>
    ''' Indexed by calendar year, then 0 for the summer-time start and 1 for its end.
    ''' </summary>
    Public annees(9999, 1) As UInteger '1998

    Public Function HeureEte(ByVal timestamp As UInteger) As Integer
        Dim dOrigineUTC, dRecord As DateTime
        Dim decalage As Integer = 1
        Dim dOrigine As New DateTime(1970, 1, 1, 0, 0, 0)
        ' ToUniversalTime treats the unspecified-kind origin as local time, so the origin shifts
        ' by this machine's offset.
        dOrigineUTC = dOrigine.ToUniversalTime()
        dRecord = dOrigineUTC.AddSeconds(timestamp)
        ' Both bounds are inclusive. A year with no bounds loaded holds zeros, so it yields 1.
        If timestamp >= annees(dRecord.Year, 0) And timestamp <= annees(dRecord.Year, 1) Then
            decalage = 2
        End If
        Return decalage
    End Function

    Public Sub ChargeTSSaving()
        'Mise à l'heure d'été, il faut connaître l'année en cours
        'On commence par l'année 1998, et 22 ici... soit 1998..2020
        For a As Integer = 1998 To 2020
        Next
    End Sub
End Module
