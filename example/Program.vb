' Example: dotnet run --project example -- <depth m> <period s>
Module Program
    Sub Main(args As String())
        Dim d As Double = Double.Parse(args(0), Globalization.CultureInfo.InvariantCulture)
        Dim T As Double = Double.Parse(args(1), Globalization.CultureInfo.InvariantCulture)
        Dim wave As New [Partial].Dispersion()
        wave.SetParameter(d, T)
        Console.WriteLine($"k = {wave.k:F4} 1/m, L = {wave.L:F2} m, C = {wave.C:F3} m/s, Cg = {wave.Cg:F3} m/s")
        ' A 2 m wave at time T/8, x = 10 m on a scale of 1 unit a metre and 100 units a metre upward.
        wave.GetZ(T / 8, 10, 1, 100, 2, 0, T)
        Console.WriteLine($"GetZ: retZ = {wave.retZ}")
        ' Particle 1 m below the surface, the wave height given in screen units (200).
        wave.GetPos(T / 8, 10, -1, 200, 0, T)
        Console.WriteLine($"GetPos: retPos = {wave.retPos}")
        wave.GetVector(T / 8, 10, -1, 200, 0, T)
        Console.WriteLine($"GetVector: Vector = {wave.Vector}")
        wave.GetOvalTrace(10, -1, T / 8, 200, 0, T)
        Console.WriteLine($"GetOvalTrace: Cpt = {wave.Cpt}")
    End Sub
End Module
