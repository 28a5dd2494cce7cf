Option Strict On
Option Explicit On

Namespace ClassLibrary1

<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
Public Class MathLib

    ''' <summary>
    ''' Returns the upper-tail probability of a chi-square value f with df degrees of freedom. f of
    ''' 0 or less gives 1.
    ''' </summary>
    Public Shared Function ChiSquare(ByVal f As Double, ByVal df As Double) As Double
        ' (1) FIND VALUE OF THE INTEGRAND AT ITS LOWER LIMIT, IE, WHEN X = F/2.
        Dim x, y, r, pa, ak, l, s, p As Double
        x = 0.5 * f         '        HALF CHI-SQUARE
        pa = 0.5 * df       '        HALF DEGREES OF FREEDOM
        If x <= 0 Then Return 1
        ak = pa
        l = 1
        y = 0
        ' For large x, an asymptotic series is used. Both loops stop once adding a term no longer
        ' increases y.
        If x >= 13 AndAlso pa <= x Then
            p = 0
            s = x

            Do
                r = y
                y = y + l
                ak = ak - 1
                l *= ak / x
            Loop While y > r

        Else
            ' (2) NOW FIND VALUE OF THE INTEGRAL THRU SERIES REPRESENTATION OF THE 
            '     GAMMA FUNCTION, EMPLOYING THE IDENTITY GAMMA(X + 1) = X*GAMMA(X).
            '     COMPUTATION PROCEED UPWARD FROM THE LOWER LIMIT OF THE INTEGRAL.
            '     IF X IS SMALL, THIS SCHEME IS STABLE.
            p = 1
            s = -pa

            Do
                r = y
                y = y + l
                ak = ak + 1
                l = l * x / ak
            Loop While y > r
        End If
        r = Math.Log(y) - x + pa * Math.Log(x) - LogGamma(pa)
        ' Log results below -600 are set to 0 rather than passed to Exp.
        If r > -600 Then r = Math.Exp(r) Else r = 0
        Return r / s + p
    End Function

    ' Returns natural logarithm of the gamma function
    ' The Algorithm References:  Mathematics of Computation, 22, 
    ' 1968, pg. 688-689.
    ' GSA Statistical Methods Manual, Algorithms 2.5 and 2.6.
    Public Shared Function LogGamma(ByVal z As Double) As Double
        Dim x, gZ, y As Double          '       WORKING VAR, "X SQUARED"
        Dim i, s As Integer
        x = z               '        X IS WORKING VARIABLE
        gZ = 0           '        INITIALIZE LOG-GAMMA (Z)

        If x <= 13 Then
            ' Shifts x upward until the series is accurate. For z = 2.5, s = Int(11.5) = 11, x
            ' ends at 13.5, and gZ holds the product of the 11 shifted factors, which is then
            ' subtracted as a log.
            s = CType(Int(14 - x), Integer)    '        IF X IS < 13, USE THE IDENTITY GAMMA(X+1)=X*GAMMA(X)
            gZ = 1           '        REPEATEDLY UNTIL X IS >= 14. THIS INTRODUCES
            '        ANTILOG-GAMMA (S) AS A MULTIPLICATIVE CONSTANT.
            For i = 0 To s - 1
                gZ = gZ * x
                x = x + 1
            Next

            gZ = Math.Log(gZ)

        End If

        y = x * x            '        COMPUTE LOG-GAMMA (X) BERNOUILLI"S SERIES
        ' Stirling series with correction terms; 0.918938533 is ln(sqrt(2*pi)).
        Return (0.0833333333 - _
        (0.00277777777 - 0.000793650793 / y) / y) / x _
        + 0.918938533 - x + (x - 0.5) * Math.Log(x) - gZ
    End Function


End Class
End Namespace
