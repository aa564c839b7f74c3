''' <summary>
''' Writes small station archives (yyyy-MM.wlk) in the layout VP2read reads: a 212-byte header,
''' then for each day with records two 88-byte summaries (types 2 and 3) and its 88-byte
''' interval records (type 1).
''' </summary>
Public Class Archive
    Public Class Rec
        Public Minutes As Short
        Public Interval As Byte = 5         ' minutes
        Public OutTemp As Short = 500       ' tenths of °F
        Public Hum As Short = 800           ' tenths of %
        Public Bar As Short = 29920         ' thousandths of inHg
        Public Rain As Short = 0            ' clicks, collector type in the high bits
        Public Wind As Short = 100          ' tenths of mph
        Public WindDir As Byte = 4
        Public Solar As Short = 200
        Public UV As Byte = 10              ' tenths
    End Class

    ''' <summary>A day of records every interval minutes (5 by default) from the first interval.</summary>
    Public Shared Function Day(count As Integer, Optional interval As Byte = 5) As Rec()
        Return Enumerable.Range(1, count).Select(Function(i) New Rec With {.Minutes = CShort(i * interval), .Interval = interval}).ToArray()
    End Function

    ''' <summary>days(d) holds the interval records of day d (1 to 31).</summary>
    Public Shared Sub Write(path As String, days As Dictionary(Of Integer, Rec()))
        Using w As New IO.BinaryWriter(IO.File.Create(path))
            w.Write(Text.Encoding.ASCII.GetBytes("WDAT5.0".PadRight(16, ChrW(0))))
            w.Write(days.Values.Sum(Function(r) r.Length + 2))
            Dim start As Short = 0
            For d = 0 To 31
                Dim n = If(days.ContainsKey(d), days(d).Length + 2, 0)
                w.Write(CUShort(n)) : w.Write(start) : w.Write(CUShort(0))
                start += CShort(n)
            Next
            For Each d In days.Keys.OrderBy(Function(k) k)
                w.Write(CByte(2)) : w.Write(New Byte(86) {})
                w.Write(CByte(3)) : w.Write(New Byte(86) {})
                For Each r In days(d)
                    w.Write(New Byte() {1, r.Interval, 0, 0}) : w.Write(r.Minutes)
                    w.Write(r.OutTemp) : w.Write(r.OutTemp) : w.Write(r.OutTemp) : w.Write(CShort(700))
                    w.Write(r.Bar) : w.Write(r.Hum) : w.Write(CShort(450)) : w.Write(r.Rain) : w.Write(CShort(0))
                    w.Write(r.Wind) : w.Write(r.Wind) : w.Write(r.WindDir) : w.Write(r.WindDir) : w.Write(CShort(1))
                    w.Write(r.Solar) : w.Write(r.Solar) : w.Write(r.UV) : w.Write(r.UV)
                    ' leaf temperatures (offset 90), extra radiation, new sensors, forecast, ET
                    w.Write(Enumerable.Repeat(CByte(150), 4).ToArray()) : w.Write(New Byte(15) {})
                    ' soil temperatures, soil moistures, leaf wetness, extra temperatures, extra humidities
                    w.Write(Enumerable.Repeat(CByte(150), 6).ToArray()) : w.Write(New Byte(9) {})
                    w.Write(Enumerable.Repeat(CByte(150), 7).ToArray()) : w.Write(New Byte(6) {})
                Next
            Next
        End Using
    End Sub
End Class
