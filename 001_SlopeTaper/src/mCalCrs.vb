''' <summary>
''' Crossings of lines and segments (001_SlopeTaper, 003_mdbom).
''' </summary>
Public Class mCalCrs

    Private Const NERZERO As Double = 0.00000001

    ''' <summary>
    ''' The crossing of the line through L1(0), L1(1) with the line through L2(0), L2(1) into VX.
    ''' False when the lines are parallel.
    ''' </summary>
    Public Function kVecCalcCross2Lin(ByVal L1() As mVecCalc.Vector, ByVal L2() As mVecCalc.Vector, ByRef VX As mVecCalc.Vector) As Boolean
        Dim t As Double
        If Not CrossParam(L1(0), L1(1), L2(0), L2(1), t, Nothing) Then Return False
        VX.X = L1(0).X + t * (L1(1).X - L1(0).X)
        VX.Y = L1(0).Y + t * (L1(1).Y - L1(0).Y)
        Return True
    End Function

    ''' <summary>
    ''' Whether the segments L1 and L2 cross, ends included; WP gets the crossing.
    ''' </summary>
    Public Function _kVecCalcCross2L(ByVal L1 As mVecCalc.CMxLine, ByVal L2 As mVecCalc.CMxLine, ByRef WP As mVecCalc.Vector) As Boolean
        Dim t As Double
        Dim u As Double
        If Not CrossParam(L1.m_vts0, L1.m_vts1, L2.m_vts0, L2.m_vts1, t, u) Then Return False
        If t < -NERZERO OrElse t > 1 + NERZERO OrElse u < -NERZERO OrElse u > 1 + NERZERO Then Return False
        WP.X = L1.m_vts0.X + t * (L1.m_vts1.X - L1.m_vts0.X)
        WP.Y = L1.m_vts0.Y + t * (L1.m_vts1.Y - L1.m_vts0.Y)
        Return True
    End Function

    ''' <summary>
    ''' The crossing as A + t (B - A) = C + u (D - C). False when AB and CD are parallel.
    ''' </summary>
    Private Function CrossParam(ByVal A As mVecCalc.Vector, ByVal B As mVecCalc.Vector, ByVal C As mVecCalc.Vector, ByVal D As mVecCalc.Vector, ByRef t As Double, ByRef u As Double) As Boolean
        Dim d1x As Double = B.X - A.X
        Dim d1y As Double = B.Y - A.Y
        Dim d2x As Double = D.X - C.X
        Dim d2y As Double = D.Y - C.Y
        Dim den As Double = d1x * d2y - d1y * d2x
        If Math.Abs(den) < NERZERO Then Return False
        t = ((C.X - A.X) * d2y - (C.Y - A.Y) * d2x) / den
        u = ((C.X - A.X) * d1y - (C.Y - A.Y) * d1x) / den
        Return True
    End Function

End Class
