''' <summary>
''' Runs the alignment command four times through the stub's Main, feeding one console line per run:
''' an empty line, one vertex, two lone numbers, and a closed four-vertex polyline with bulges. The
''' expected output holds two error messages and the elements of one alignment. For that alignment,
''' bulge 0 from (0,0) to (10,0) gives a line, and bulge 1 from (10,0) to (10,10) gives a half
''' circle through (15,5). Bulge -1 from (10,10) to (10,20) bends the other way, through (5,15), and
''' closing the polyline adds the line back to (0,0).
''' </summary>
Public Class HMapDGM2Tests
    <Xunit.Fact>
    Public Sub CreatesAlignmentOnlyFromValidPolyline()
        Dim output As New IO.StringWriter
        Console.SetOut(output)
        Console.SetIn(New IO.StringReader("/5 5 0/1 2/0 0 0 10 0 1 10 10 -1 10 20 0 c".Replace("/", vbLf)))
        For run = 1 To 4
            Bricscad.Program.Main({"TORTERIOHMap.dll", "HMapCivil_createAlignmentFromPolyline"})
        Next
        Xunit.Assert.Equal("//Fehler bei Wahl Polyline, keine gültige Polylinie./" &
            "/Fehler bei Erstellung Alignment: Index was outside the bounds of the array./" &
            "/(0|0) (10|0)/(10|0) (15|5) (10|10)/(10|10) (5|15) (10|20)/(10|20) (0|0)/", output.ToString().Replace("Polylinie wählen: ", "").Replace(vbLf, "/"))
    End Sub
End Class
