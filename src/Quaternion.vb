''' <summary>
''' Represents a quaternion as a four-element Vector in the order w, x, y, z, with component-wise
''' arithmetic, the Hamilton product, conjugate, inverse and norm. RotAxis builds a rotation
''' quaternion from an axis and an angle. Rot turns it into a 4x4 matrix whose row and column 0
''' carry a homogeneous weight, which is the path Vector.RotAxisQuat takes. Slerp interpolates
''' between two quaternions, and Sphere4D maps one to a 4D vector that Vector.Sphere4D maps back.
''' Each arithmetic operator returns a new instance and leaves its operands unchanged.
''' </summary>
Public Class Quaternion
    Implements IComparable, ICloneable

    ''' <summary>
    ''' Every constructor gives this four elements, and Clone copies it through Vector.Clone, which
    ''' copies into a new array.
    ''' </summary>
    Public q As Vector

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim ret As New Quaternion
        ret.q = q.Clone
        Return ret
    End Function

    ''' <summary>
    ''' Sets bit i when component i differs, so (1, 0, 0, 0) against (1, 2, 0, 0) gives 2. Zero
    ''' means all four match exactly, and the value is a difference mask, not an ordering.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Dim ret As Integer
        Dim lh As Quaternion = Me
        Dim rh As Quaternion = obj
        ret = 0
        Dim i As Integer
        i = 0
        While i <= 3
            If lh.q.x(i) <> rh.q.x(i) Then
                ret = ret Or (1 << i)
            End If
            i += 1
        End While

        Return ret
    End Function
    ''' <summary>
    ''' A non-quaternion is never equal; otherwise equality is exact component-wise comparison
    ''' through CompareTo.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim ret As Integer
        If Not TypeOf obj Is Quaternion Then
            Return False
        End If
        ret = CompareTo(obj)
        If ret = 0 Then
            Return True
        End If
        Return False
    End Function
    Public Shared Operator =(ByVal lh As Quaternion, ByVal rh As Quaternion) As Boolean
        Dim ret As Integer
        ret = lh.CompareTo(rh)
        If ret = 0 Then
            Return True
        End If
        Return False
    End Operator

    Public Shared Operator <>(ByVal lh As Quaternion, ByVal rh As Quaternion) As Boolean
        Return Not (lh = rh)
    End Operator

    Public Sub New()
        q = New Vector(4)
        Dim i As Integer
        i = 0
        While i <= 3
            q.x(i) = 0
            i += 1
        End While
    End Sub
    Public Sub New(ByVal w As Double, ByVal x As Double, ByVal y As Double, ByVal z As Double)
        q = New Vector(4)
        q.x(0) = w
        q.x(1) = x
        q.x(2) = y
        q.x(3) = z
    End Sub
    Public Sub New(ByVal s As Double, ByVal v As Vector)
        q = New Vector(4)
        q.x(0) = s
        q.x(1) = v.x(0)
        q.x(2) = v.x(1)
        q.x(3) = v.x(2)
    End Sub

    Public Shared Operator *(ByVal lh As Quaternion, ByVal rh As Double) As Quaternion
        Dim i As Integer = 0
        Dim dRet As New Quaternion
        i = 0
        While i <= 3
            dRet.q.x(i) = lh.q.x(i) * rh
            i += 1
        End While
        Return dRet
    End Operator
    Public Shared Operator /(ByVal lh As Quaternion, ByVal rh As Double) As Quaternion
        Dim i As Integer = 0
        Dim dRet As New Quaternion
        ' Division by zero returns the zero quaternion instead of infinities, and Inverse relies
        ' on this for a zero input.
        If rh = 0 Then Return dRet
        i = 0
        While i <= 3
            dRet.q.x(i) = lh.q.x(i) / rh
            i += 1
        End While
        Return dRet
    End Operator
    Public Shared Operator +(ByVal lh As Quaternion, ByVal rh As Quaternion) As Quaternion
        Dim i As Integer = 0
        Dim dRet As New Quaternion
        i = 0
        While i <= 3
            dRet.q.x(i) = lh.q.x(i) + rh.q.x(i)
            i += 1
        End While
        Return dRet
    End Operator
    Public Shared Operator -(ByVal lh As Quaternion, ByVal rh As Quaternion) As Quaternion
        Dim i As Integer = 0
        Dim dRet As New Quaternion
        i = 0
        While i <= 3
            dRet.q.x(i) = lh.q.x(i) - rh.q.x(i)
            i += 1
        End While
        Return dRet
    End Operator
    ''' <summary>
    ''' Hamilton product with w in element 0, so it does not commute: i = (0, 1, 0, 0) times j = (0,
    ''' 0, 1, 0) gives k = (0, 0, 0, 1), while j times i gives -k.
    ''' </summary>
    Public Shared Operator *(ByVal lh As Quaternion, ByVal rh As Quaternion) As Quaternion
        Dim dRet As New Quaternion
        dRet.q.x(0) = lh.q.x(0) * rh.q.x(0) - lh.q.x(1) * rh.q.x(1) - lh.q.x(2) * rh.q.x(2) - lh.q.x(3) * rh.q.x(3)
        dRet.q.x(1) = lh.q.x(0) * rh.q.x(1) + lh.q.x(1) * rh.q.x(0) + lh.q.x(2) * rh.q.x(3) - lh.q.x(3) * rh.q.x(2)
        dRet.q.x(2) = lh.q.x(0) * rh.q.x(2) - lh.q.x(1) * rh.q.x(3) + lh.q.x(2) * rh.q.x(0) + lh.q.x(3) * rh.q.x(1)
        dRet.q.x(3) = lh.q.x(0) * rh.q.x(3) + lh.q.x(1) * rh.q.x(2) - lh.q.x(2) * rh.q.x(1) + lh.q.x(3) * rh.q.x(0)
        Return dRet
    End Operator

    Public Function SquareAbs() As Double
        Dim i As Integer = 0
        Dim sum As Double = 0
        Dim q2 As New Quaternion
        q2 = Clone()
        i = 0
        While i <= 3
            sum += q2.q.x(i) * q2.q.x(i)
            i += 1
        End While
        Return sum
    End Function
    Public Function Abs() As Double
        Dim dRet As Double = 0
        dRet = Math.Sqrt(SquareAbs())
        Return dRet
    End Function
    Public Function Conjugation() As Quaternion
        Dim ret As New Quaternion(q.x(0), -q.x(1), -q.x(2), -q.x(3))
        Return ret
    End Function
    ''' <summary>
    ''' Conjugate over squared norm, so (0, 2, 0, 0) gives (0, -0.5, 0, 0); a zero quaternion comes
    ''' back as zero through the guard in operator /.
    ''' </summary>
    Public Function Inverse() As Quaternion
        Dim ret As New Quaternion
        ret = Conjugation() / SquareAbs()
        Return ret
    End Function
    Public Function Dot(ByVal rh As Quaternion) As Double
        Dim dRet As Double = 0
        Dim i As Integer = 0
        i = 0
        While i <= 3
            dRet += q.x(i) * rh.q.x(i)
            i += 1
        End While
        Return dRet
    End Function
    ''' <summary>
    ''' An axis that is not four elements long yields the all-zero quaternion, not the identity.
    ''' Otherwise the axis is divided by its element 0 and normalised, and elements 1 to 3 are
    ''' scaled by sin(theta/2); the instance's own components are not read. A homogeneous axis (1,
    ''' 0, 0, 1) with theta = pi gives about (0, 0, 0, 1).
    ''' </summary>
    Public Function RotAxis(ByVal Axis As Vector, ByVal theta As Double) As Quaternion
        Dim i As Integer = 0
        Dim dRet As New Quaternion
        If Axis.x.Length <> 4 Then
            Return dRet
        End If
        Dim tmp As Vector
        tmp = Axis.Homogeneous().NormalVec()
        dRet.q.x(i) = Math.Cos(theta / 2)
        i = 1
        While i <= 3
            dRet.q.x(i) = tmp.x(i) * Math.Sin(theta / 2)
            i += 1
        End While
        Return dRet
    End Function
    ''' <summary>
    ''' Rows and columns 1 to 3 hold the rotation matrix of a unit quaternion, and row and column 0
    ''' are the identity so a weight passes through. For (0, 0, 0, 1) the diagonal is 1, -1, -1, 1.
    ''' </summary>
    Public Function Rot() As Matrix
        Dim ret As New Matrix(4)
        Dim q2 As New Quaternion
        q2 = Clone()
        ret.x(0).x(0) = 1
        ret.x(0).x(1) = 0
        ret.x(0).x(2) = 0
        ret.x(0).x(3) = 0

        ret.x(1).x(0) = 0
        ret.x(1).x(1) = 1 - 2 * q2.q.x(2) * q2.q.x(2) - 2 * q2.q.x(3) * q2.q.x(3)
        ret.x(1).x(2) = 2 * q2.q.x(1) * q2.q.x(2) - 2 * q2.q.x(0) * q2.q.x(3)
        ret.x(1).x(3) = 2 * q2.q.x(1) * q2.q.x(3) + 2 * q2.q.x(0) * q2.q.x(2)

        ret.x(2).x(0) = 0
        ret.x(2).x(1) = 2 * q2.q.x(2) * q2.q.x(1) + 2 * q2.q.x(0) * q2.q.x(3)
        ret.x(2).x(2) = 1 - 2 * q2.q.x(1) * q2.q.x(1) - 2 * q2.q.x(3) * q2.q.x(3)
        ret.x(2).x(3) = 2 * q2.q.x(2) * q2.q.x(3) - 2 * q2.q.x(0) * q2.q.x(1)

        ret.x(3).x(0) = 0
        ret.x(3).x(1) = 2 * q2.q.x(3) * q2.q.x(1) - 2 * q2.q.x(0) * q2.q.x(2)
        ret.x(3).x(2) = 2 * q2.q.x(3) * q2.q.x(2) + 2 * q2.q.x(0) * q2.q.x(1)
        ret.x(3).x(3) = 1 - 2 * q2.q.x(1) * q2.q.x(1) - 2 * q2.q.x(2) * q2.q.x(2)

        Return ret
    End Function

    ''' <summary>
    ''' Here q is the parameter, and this instance's components are Me.q. The dot is taken as the
    ''' cosine of the angle between them, which holds for unit quaternions. At t = 0, s0 = 1 and s1
    ''' = 0, giving this quaternion.
    ''' </summary>
    Public Function Slerp(ByVal q As Quaternion, ByVal t As Double) As Quaternion
        Dim ret As New Quaternion
        Dim theta As Double
        Dim cos As Double
        Dim dev As Double
        Dim s0 As Double
        Dim s1 As Double
        Dim inv As Double
        inv = 1
        cos = Dot(q)
        ' dev is the squared sine of the angle between the two; rounding can take it below 0.
        dev = 1 - cos * cos
        theta = Math.Acos(cos)
        If dev <= 0 Then
            'same
            Return Clone()
        Else
            ' Acos of a negative cosine always exceeds pi/2, so inv is -1 here and the other
            ' quaternion is negated, which takes the shorter arc to the same rotation.
            If cos < 0 Then
                If theta > Math.PI / 2 Then
                    inv = -1
                End If
                cos = -cos
                theta = Math.Acos(cos)
                s0 = Math.Sin(theta * (1 - t)) / Math.Sin(theta)
                s1 = Math.Sin(theta * t) / Math.Sin(theta)
            Else
                s0 = Math.Sin(theta * (1 - t)) / Math.Sin(theta)
                s1 = Math.Sin(theta * t) / Math.Sin(theta)
            End If
        End If

        ret.q.x(0) = Me.q.x(0) * s0 + q.q.x(0) * s1 * inv
        ret.q.x(1) = Me.q.x(1) * s0 + q.q.x(1) * s1 * inv
        ret.q.x(2) = Me.q.x(2) * s0 + q.q.x(2) * s1 * inv
        ret.q.x(3) = Me.q.x(3) * s0 + q.q.x(3) * s1 * inv
        Return ret
    End Function
    ''' <summary>
    ''' Blends with weights 1 - t and t, because the dev factors cancel whenever dev is finite and
    ''' non-zero; the result is not renormalised.
    ''' </summary>
    Public Function Slerp2(ByVal q As Quaternion, ByVal t As Double) As Quaternion
        Dim cos As Double
        Dim dev As Double
        cos = Dot(q)
        dev = Math.Sqrt(1 - cos * cos)
        Dim r As Quaternion
        r = Me * (dev * (1 - t) / dev) + q * (dev * t / dev)
        Return r
    End Function

    ''' <summary>
    ''' For a unit quaternion the result has length 1, since its squares sum to ((1 - w)^2 + x^2 +
    ''' y^2 + z^2) / (2(1 - w)) = 1. The result is flagged homogeneous, so Vector operators treat
    ''' element 0 as a weight.
    ''' </summary>
    Public Function Sphere4D() As Vector
        Dim dRet As New Vector(4, True)
        Dim i As Integer
        ' dDenom is sqrt(2(1 - w)), so w = 1 makes it 0 and the divisions give NaN or infinity. For
        ' example, (0, 1, 0, 0) gives dDenom = sqrt 2 and the result (0.7071, 0.7071, 0, 0).
        Dim dDenom As Double = Math.Sqrt(2 * (1 - q.x(0)))
        dRet.x(0) = (1 - q.x(0)) / dDenom
        For i = 1 To 3
            dRet.x(i) = q.x(i) / dDenom
        Next

        Return dRet
    End Function

End Class
