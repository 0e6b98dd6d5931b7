Imports Xunit

' Expected figures come from linear wave theory (g = 9.8): the dispersion relation
' ω² = g·k·tanh(kd), solved by hand for d = 10 m, T = 10 s, gives kd = 0.6805879.
Public Class DispersionTests
    Const KD As Double = 0.6805879
    Const Depth As Double = 10, Period As Double = 10
    Const K As Double = KD / Depth
    Const Omega As Double = 2 * Math.PI / Period

    Private Shared Function Solved() As Dispersion
        Dim wave As New Dispersion()
        wave.SetParameter(Depth, Period)
        Return wave
    End Function

    <Fact>
    Public Sub SetParameterSolvesTheDispersionRelation()
        Dim wave = Solved()
        Assert.Equal(K, wave.k, 5)
        Assert.Equal(92.32, wave.L, 2)
        Assert.Equal(9.232, wave.C, 3)
        Assert.Equal(8.064, wave.Cg, 3)
    End Sub

    ' The shallow start (kh < 1) is the case above; these are the deep start (1 <= kh <= 100)
    ' and kh > 100, where kd is taken as kh. Deep water gives L = gT²/2π and Cg = C/2.
    <Theory>
    <InlineData(100.0, 5.0, 38.993)>
    <InlineData(5000.0, 2.0, 6.239)>
    Public Sub SetParameterInDeepWater(d As Double, T As Double, expectedL As Double)
        Dim wave As New Dispersion()
        wave.SetParameter(d, T)
        Assert.Equal(expectedL, wave.L, 3)
        Assert.Equal(wave.C / 2, wave.Cg, 6)
    End Sub

    <Fact>
    Public Sub SetParameterWithNoDepthGivesNaN()
        Dim wave As New Dispersion()
        wave.SetParameter(0, Period)
        Assert.True(Double.IsNaN(wave.k) AndAlso Double.IsNaN(wave.L) AndAlso
                    Double.IsNaN(wave.C) AndAlso Double.IsNaN(wave.Cg))
    End Sub

    ' η = H1/2·cos(kx − ωt) + H2/2·cos(kx + ωt), with x in screen units times ratioH.
    <Fact>
    Public Sub GetZGivesTheSurfaceOfBothWaves()
        Dim wave = Solved()
        Dim surfaceKx = K * 20 * 0.5, surfaceWt = Omega * 2.5
        wave.GetZ(2.5, 20, 0.5, 100, 2, 1, Period)
        Assert.Equal(CInt((Math.Cos(surfaceKx - surfaceWt) + Math.Cos(surfaceKx + surfaceWt) / 2) * 100), wave.retZ)
    End Sub

    ' ξ = −H/2·cosh(k(z+d))/sinh(kd)·sin(kx ∓ ωt), ζ = H/2·sinh(k(z+d))/sinh(kd)·cos(kx ∓ ωt);
    ' the velocity is their rate of change, negative for the wave that runs toward −x.
    ' Both tests take the particle at x = 10, z = −1 at time 1.25 s.
    Shared ReadOnly kx As Double = K * 10, wt As Double = Omega * 1.25
    Shared ReadOnly ch As Double = Math.Cosh(K * 9) / Math.Sinh(KD), sh As Double = Math.Sinh(K * 9) / Math.Sinh(KD)

    <Fact>
    Public Sub GetPosGivesTheParticleDisplacement()
        Dim wave = Solved()
        wave.GetPos(1.25, 10, -1, 200, 100, Period)
        Assert.Equal(CInt(-ch * (100 * Math.Sin(kx - wt) + 50 * Math.Sin(kx + wt))), wave.retPos.X)
        Assert.Equal(CInt(sh * (100 * Math.Cos(kx - wt) + 50 * Math.Cos(kx + wt))), wave.retPos.Y)
    End Sub

    <Fact>
    Public Sub GetVectorGivesTheParticleVelocity()
        Dim wave = Solved()
        wave.GetVector(1.25, 10, -1, 200, 100, Period)
        Assert.Equal(CInt(Omega * ch * (100 * Math.Cos(kx - wt) - 50 * Math.Cos(kx + wt))), wave.Vector.X)
        Assert.Equal(CInt(Omega * sh * (100 * Math.Sin(kx - wt) - 50 * Math.Sin(kx + wt))), wave.Vector.Y)
    End Sub

    ' The trace is the velocity times the time; d = 8 m, T = 7 s gives kd = 0.9112686.
    <Fact>
    Public Sub GetOvalTraceDependsOnWhereTheParticleStands()
        Dim wave As New Dispersion()
        wave.SetParameter(8, 7)
        wave.GetOvalTrace(20, -5.5, 2.9, 120, 0, 7)
        Assert.Equal(New Drawing.Point(148, -14), wave.Cpt)
    End Sub
End Class
