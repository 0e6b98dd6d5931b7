' Computes linear water-wave quantities for a given depth and period, then evaluates fields made
' of two waves running in opposite directions. SetParameter stores depth d and period T and runs
' Newton, which fills k, L, C and Cg. Every Get method reads k and d, so SetParameter must run
' first. Those methods take their own time, heights and period as arguments, which hide the fields
' of the same names. They report results by writing rounded integers into retZ, retPos, Vector and
' Cpt.
Option Strict On
Public Class Dispersion
    ''' <summary>
    ''' Set by Newton: wave number, wavelength, phase speed and group speed, in the units of d and
    ''' T, with g taken as 9.8.
    ''' </summary>
    Public k, L, C, Cg As Double
    Public d As Double
    Public H1, H2 As Double
    Public T As Double
    Public time As Double
    ''' <summary>
    ''' Output fields of the Get methods; CInt rounds to the nearest integer, with halves going to
    ''' even.
    ''' </summary>
    Public retZ As Integer
    Public x As Integer
    Public retPos As Point
    Public pt As Point
    Public Vector As Point
    Public Cpt As Point
    Public Ipos As Point
    Public Sub SetParameter(ByVal d_in As Double, ByVal T_in As Double)
        d = d_in
        T = T_in
        Call Newton()
    End Sub
    ''' <summary>
    ''' Solves x·tanh(x) = kh for x = k·d by Newton's method on a − kh·coth(a), whose derivative is
    ''' 1 + kh(coth²a − 1); Ch holds coth(a) here, not cosh.
    ''' </summary>
    Sub Newton()
        Dim a As Double
        Dim TwoPI As Double = 6.283185307179586
        Dim f As Double
        Dim fd As Double
        Dim w As Double
        Dim t As Double
        Dim St As Integer
        Dim kh As Double
        Dim Ch, Sh, xo As Double
        St = 100
        ' TwoPI holds 2π here, so kh is 2π·d over the deep-water wavelength gT²/2π, i.e. k0·d.
        ' Example: d = 10, T = 10 gives kh ≈ 0.403.
        kh = ((TwoPI * d) / ((9.8 * Me.T * Me.T) / TwoPI))
        ' f starts at 10 so each loop runs at least once; it then holds the relative step 1 − t/a,
        ' and iteration stops once that is within 1e-5.
        f = 10
        w = 0.00001
        t = 0
        ' Above kh = 100, tanh(x) equals 1 in double precision, so the root x = kh is taken
        ' without iterating.
        If kh > St Then
            t = kh
        ElseIf kh < 1 Then
            ' Shallow start: tanh(a) ≈ a gives a² ≈ kh, so kh ≈ 0.403 starts at 0.635 and
            ' converges near 0.681.
            a = Math.Sqrt(kh)
            Do While Math.Abs(f) > w
                Sh = Math.Sinh(a)
                Ch = Math.Cosh(a) / Sh
                t = a - (a - (kh * Ch)) / (1 + (kh * ((Ch * Ch) - 1)))
                f = 1 - (t / a)
                a = t
            Loop
        Else
            ' For kh from 1 to 100, tanh is near 1, so kh itself is the starting guess.
            a = kh
            Do While Math.Abs(f) > w
                Sh = Math.Sinh(a)
                Ch = Math.Cosh(a) / Sh
                t = a - (a - (kh * Ch)) / (1 + (kh * ((Ch * Ch) - 1)))
                f = 1 - (t / a)
                a = t
            Loop
        End If
        xo = t
        ' With x = k·d, L = 2πd/x and C = L/T; x ≈ 0.681 at d = 10 gives L ≈ 92.3 and C ≈ 9.23.
        L = TwoPI * d / xo             'excel  /kh(x,kho,xo)=L(L0,x,xo,ux,ho)
        C = TwoPI * d / Me.T / xo         'excel  /kh(x,kho,xo)=C(L0,x,xo,ux,ho)*T
        Sh = Math.Sinh(2 * xo)
        ' With 2x ≈ 1.362, sinh ≈ 1.826 makes the bracket ≈ 1.746 and Cg ≈ 8.06.
        Cg = C / 2.0F * (1 + (2 * xo / Sh)) 'excel '/kh(x,kho,xo)=Cg(x,xo,ux,ho)
        '/L(L0,x,xo,ux,ho)=k(x,xo,ho)
        k = xo / d
    End Sub
    Sub GetZ(ByVal time As Double, ByVal x As Integer, ByVal ratioH As Double, _
                   ByVal ratioV As Double, ByVal H1 As Double, ByVal H2 As Double, _
                   ByVal T As Double)

        Dim z As Double
        Dim kx As Double
        Dim wt As Double
        Dim w As Double
        ' ratioH converts x into the units of k, and ratioV scales the elevation before rounding;
        ' equal H1 and H2 give a standing wave.
        kx = x * ratioH
        w = Math.Tau / T
        wt = w * time
        z = H1 / 2 * Math.Cos(k * kx - wt) + H2 / 2 * Math.Cos(k * kx + wt)
        retZ = CInt(z * ratioV)
    End Sub
    '---------------------------------------
    '    posX(t,iX,0)=H1*[-cosh(k(z+d)]/(2*sinh(kd))*sin(kx-wt)+H2*[-cosh(k(z+d)]/(2*sinh(kd))*sin(kx+wt)
    '    posZ(t,iX,0)=H1*[sinh(k(z+d)]/(2*sinh(kd))*cos(kx-wt)+H2*[sinh(k(z+d)]/(2*sinh(kd))*cos(kx+wt)
    Sub GetPos(ByVal time As Double, ByVal x As Double, ByVal z As Double, _
                ByVal H1 As Double, ByVal H2 As Double, ByVal T As Double)

        Dim posX As Double
        Dim posZ As Double

        Dim kx As Double
        Dim kd As Double
        Dim wt As Double
        Dim w As Double
        Dim Ch As Double
        Dim Sh As Double
        Dim Sh_kd As Double
        Dim Ch_kd As Double

        ' x is used without ratioH scaling, so x and z must already be in the units of d.
        kx = k * x
        kd = k * d
        w = Math.Tau / T
        wt = w * time
        ' z is measured from the still surface, so z = −d makes k(z+d) zero, which removes
        ' vertical motion at the bottom while horizontal motion remains.
        Ch = Math.Cosh(k * (z + d))
        Sh = Math.Sinh(k * (z + d))
        Sh_kd = Math.Sinh(kd)
        Ch_kd = Math.Cosh(kd)

        posX = -H1 / 2 * Ch / Sh_kd * Math.Sin(kx - wt) - H2 / 2 * Ch / Sh_kd * Math.Sin(kx + wt)
        posZ = H1 / 2 * Sh / Sh_kd * Math.Cos(kx - wt) + H2 / 2 * Sh / Sh_kd * Math.Cos(kx + wt)
        retPos.X = CInt(posX)
        retPos.Y = CInt(posZ)

    End Sub
    '----------------------------------------------------
    'velX(t,iX,0)=H1*w/2*cosh(k(z+d))/sinh(kd)*cos(kx-wt)-H2*w/2*cosh(k(z+d))/sinh(kd)*cos(kx+wt)
    'velZ(t,iX,0)=H1*w/2*sinh(k(z+d))/sinh(kd)*sin(kx-wt)-H2*w/2*sinh(k(z+d))/sinh(kd)*sin(kx+wt)
    Sub GetVector(ByVal time As Double, ByVal x As Double, ByVal z As Double, _
                    ByVal H1 As Double, ByVal H2 As Double, ByVal T As Double)


        Dim velX As Double
        Dim velZ As Double


        Dim kx As Double
        Dim kd As Double
        Dim wt As Double
        Dim w As Double
        Dim Ch As Double
        Dim Sh As Double
        Dim Sh_kd As Double
        Dim Ch_kd As Double

        ' These are the time derivatives of the GetPos displacements: w enters the amplitude, sine
        ' and cosine swap, and the H2 terms change sign.
        w = Math.Tau / T
        kx = k * x
        kd = k * d
        wt = w * time
        Ch = Math.Cosh(k * (z + d))
        Sh = Math.Sinh(k * (z + d))
        Sh_kd = Math.Sinh(kd)
        Ch_kd = Math.Cosh(kd)

        velX = H1 / 2 * w * Ch / Sh_kd * Math.Cos(kx - wt) - H2 / 2 * w * Ch / Sh_kd * Math.Cos(kx + wt)
        velZ = H1 / 2 * w * Sh / Sh_kd * Math.Sin(kx - wt) - H2 / 2 * w * Sh / Sh_kd * Math.Sin(kx + wt)
        ' Speeds whose magnitude is below 0.5 round to 0.
        Vector.X = CInt(velX)
        Vector.Y = CInt(velZ)

    End Sub
    '   ---------------------------------------------------------------------------
    '   oval_trace
    'velX(t,iX,0)=H1*w/2*cosh(k(z+d))/sinh(kd)*cos(kx-wt)-
    '  H2*w/2*cosh(k(z+d))/sinh(kd)*cos(kx+wt)
    'velZ(t,iX,0)=H1*w/2*sinh(k(z+d))/sinh(kd)*sin(kx-wt)-
    '  H2*w/2*sinh(k(z+d))/sinh(kd)*sin(kx+wt)
    'dx(t,iX,0)=velX(t,iX,0)*dt
    'dz(t,iX,0)=velZ(t,iX,0)*dt
    Sub GetOvalTrace(ByVal x As Double, ByVal z As Double, ByVal time As Double, _
                        ByVal H1 As Double, ByVal H2 As Double, ByVal T As Double)
        Dim velX As Double
        Dim velZ As Double
        Dim Sh As Double
        Dim Ch As Double
        Dim Sh_kd As Double
        Dim Ch_kd As Double
        Dim wt As Double
        Dim w As Double
        Dim disX As Double
        Dim disZ As Double
        Dim kd As Double
        Dim kx As Double
        kx = k * x
        kd = k * d
        wt = Math.Tau / T * time
        w = Math.Tau / T
        Ch = Math.Cosh(k * (z + d))
        Sh = Math.Sinh(k * (z + d))
        Sh_kd = Math.Sinh(kd)
        Ch_kd = Math.Cosh(kd)
        velX = H1 / 2 * w * Ch / Sh_kd * Math.Cos(kx - wt) - H2 / 2 * w * Ch / Sh_kd * Math.Cos(kx + wt)
        velZ = H1 / 2 * w * Sh / Sh_kd * Math.Sin(kx - wt) - H2 / 2 * w * Sh / Sh_kd * Math.Sin(kx + wt)
        ' The GetVector velocity is multiplied by the passed time itself, so a velocity of 0.3 at
        ' time 10 stores 3 in Cpt.
        disX = velX * time
        disZ = velZ * time
        Cpt.X = CInt(disX)
        Cpt.Y = CInt(disZ)

    End Sub
End Class
'***************************
'   End of ClsDispersion.vb
'***************************
