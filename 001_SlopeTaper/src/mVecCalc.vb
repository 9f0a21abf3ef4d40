''' <summary>
''' Plane vector helpers for the parts' geometry (001_SlopeTaper, 003_mdbom, 005_TextReplace).
''' Angles are in degrees, counter-clockwise from the X axis.
''' </summary>
Public Class mVecCalc

    Private Const NERZERO As Double = 0.00000001

    Public Structure Vector
        Dim X As Double
        Dim Y As Double
    End Structure

    ''' <summary>
    ''' A segment from m_vts0 to m_vts1.
    ''' </summary>
    Public Structure CMxLine
        Dim m_vts0 As Vector
        Dim m_vts1 As Vector
    End Structure

    ''' <summary>
    ''' Rounds half away from zero (四捨五入) to s decimals.
    ''' </summary>
    Public Function Round4(ByVal X As Double, ByVal s As Integer) As Double
        Return Math.Round(X, s, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Distance from P to the line through L1 and L2; Foot gets the foot of the perpendicular.
    ''' </summary>
    Public Function _kVecCalcPerLin(ByVal L1 As Vector, ByVal L2 As Vector, ByVal P As Vector, ByRef Foot As Vector) As Double
        Dim dx As Double = L2.X - L1.X
        Dim dy As Double = L2.Y - L1.Y
        Dim len2 As Double = dx * dx + dy * dy
        Dim t As Double = 0
        If len2 > NERZERO Then
            t = ((P.X - L1.X) * dx + (P.Y - L1.Y) * dy) / len2
        End If
        Foot.X = L1.X + t * dx
        Foot.Y = L1.Y + t * dy
        Dim dst As Double = 0
        _kVecCalcDist(P, Foot, dst)
        Return dst
    End Function

    ''' <summary>
    ''' Distance from P1 to P2 into D. False, with D = 0, when the points coincide.
    ''' </summary>
    Public Function _kVecCalcDist(ByVal P1 As Vector, ByVal P2 As Vector, ByRef D As Double) As Boolean
        D = Math.Sqrt((P2.X - P1.X) ^ 2 + (P2.Y - P1.Y) ^ 2)
        If D < NERZERO Then
            D = 0
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Direction from P1 to P2, 0 to under 360 degrees.
    ''' </summary>
    Public Function _kVecCalcAngle2P(ByVal P1 As Vector, ByVal P2 As Vector) As Double
        Dim ang As Double = Math.Atan2(P2.Y - P1.Y, P2.X - P1.X) * 180 / Math.PI
        If ang < 0 Then ang = ang + 360
        Return ang
    End Function

    ''' <summary>
    ''' The point at distance L from P in the direction ANG (degrees).
    ''' </summary>
    Public Sub _kVecCalcPolar(ByVal P As Vector, ByVal ANG As Double, ByVal L As Double, ByRef R As Vector)
        R.X = P.X + L * Math.Cos(ANG * Math.PI / 180)
        R.Y = P.Y + L * Math.Sin(ANG * Math.PI / 180)
    End Sub

    ''' <summary>
    ''' How many of the first nPt points of PT lie on the polyline of nSeg segments through VT.
    ''' </summary>
    Public Function veEntOnCheck(ByVal nSeg As Integer, ByVal VT() As Vector, ByVal PT() As Vector, ByVal nPt As Integer) As Integer
        Dim cnt As Integer = 0
        For i As Integer = 0 To nPt - 1
            For j As Integer = 0 To nSeg - 1
                Dim Foot As Vector
                Dim dst As Double = _kVecCalcPerLin(VT(j), VT(j + 1), PT(i), Foot)
                Dim dAll As Double = 0
                Dim d1 As Double = 0
                Dim d2 As Double = 0
                _kVecCalcDist(VT(j), VT(j + 1), dAll)
                _kVecCalcDist(VT(j), Foot, d1)
                _kVecCalcDist(Foot, VT(j + 1), d2)
                ' On the line, with the foot between the segment's ends.
                If dst < NERZERO AndAlso d1 + d2 - dAll < NERZERO Then
                    cnt = cnt + 1
                    Exit For
                End If
            Next
        Next
        Return cnt
    End Function

    Public Shared Function mdsVclcSubVec(ByVal A As Vector, ByVal B As Vector) As Vector
        Dim R As Vector
        R.X = A.X - B.X
        R.Y = A.Y - B.Y
        Return R
    End Function

    Public Shared Function mdsVclcVecLeng(ByVal A As Vector) As Double
        Return Math.Sqrt(A.X * A.X + A.Y * A.Y)
    End Function

End Class
