''' <summary>
''' Holds an n-element vector of doubles with an optional homogeneous flag, and supplies arithmetic,
''' products, angles, rotations, projections and line-to-line distances. When the flag is set,
''' element 0 is a weight: most operators and norms first divide by it through Homogeneous, work on
''' elements 1 onward and leave weight 1 in vector results. Only the left operand's flag decides
''' this. Many methods report bad input, such as mismatched lengths, by returning a zero vector or 0
''' instead of throwing. Rotations come in a 2D form, a Rodrigues form and a quaternion path through
''' Quaternion and Matrix, and Sphere4D converts to a Quaternion.
''' </summary>
Public Class Vector
    Implements IComparable
    Implements ICloneable      'Deep Copy supported

    ''' <summary>
    ''' When bHomo is set, element 0 is the weight that the other elements are divided by.
    ''' </summary>
    Public x() As Double
    Public bHomo As Boolean   'true => Homogeneous Coordinate

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim dTmp(x.Length - 1) As Double
        Dim i As Integer
        For i = 0 To x.Length - 1
            dTmp(i) = x(i)
        Next
        ' The array constructor leaves bHomo False, so the flag has to be copied over afterward.
        Dim ret As New Vector(dTmp)
        ret.bHomo = Me.bHomo
        Return ret
    End Function

    ''' <summary>
    ''' Returns a bit mask: 1 when the flags differ, 2 when the lengths differ, and 4 &lt;&lt; i
    ''' when component i differs (from i = 29 on, all share the top bit). So (1, 2, 3) against (1,
    ''' 5, 3) gives 8. Only the components both vectors have are compared.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Dim ret As Integer
        Dim lh As Vector = Me        'this
        Dim rh As Vector = obj        'obj

        'Homogeneous Coordinate Compare
        ret = 0
        If lh.bHomo <> rh.bHomo Then
            ret = ret Or 1
        End If
        If lh.x.Length <> rh.x.Length Then
            ret = ret Or 2
        End If

        Dim i As Integer
        For i = 0 To Math.Min(lh.x.Length, rh.x.Length) - 1
            If lh.x(i) <> rh.x(i) Then
                ret = ret Or (4 << Math.Min(i, 29))
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' A non-vector is never equal; otherwise any bit from CompareTo, including a flag or length
    ''' difference, makes the two unequal.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim ret As Integer
        If Not TypeOf obj Is Vector Then
            Return False
        End If
        ret = CompareTo(obj)
        If ret = 0 Then
            Return True
        End If
        Return False
    End Function

    Public Shared Operator =(ByVal lh As Vector, ByVal rh As Vector) As Boolean
        Dim ret As Integer
        ret = lh.CompareTo(rh)
        If ret = 0 Then
            Return True
        End If
        Return False
    End Operator

    Public Shared Operator <>(ByVal lh As Vector, ByVal rh As Vector) As Boolean
        Return Not (lh = rh)
    End Operator


    Public Sub New(n As Integer)
        Dim i As Integer
        ReDim x(n - 1)
        For i = 0 To n - 1
            x(i) = 0
        Next
        bHomo = False
    End Sub
    Public Sub New(px() As Double)
        Dim i As Integer
        ReDim Me.x(px.Length - 1)
        For i = 0 To px.Length - 1
            Me.x(i) = px(i)
        Next
        bHomo = False
    End Sub
    Public Sub New(n As Integer, pb As Boolean)
        Dim i As Integer
        ReDim x(n - 1)
        For i = 0 To n - 1
            x(i) = 0
        Next
        bHomo = pb
        If bHomo = True Then x(0) = 1
    End Sub
    ''' <summary>
    ''' When pb is set, element 0 of px is overwritten with 1 and the weight passed in is lost, so
    ''' (2, 4, 6, 8) becomes (1, 4, 6, 8), not (1, 2, 3, 4).
    ''' </summary>
    Public Sub New(px() As Double, pb As Boolean)
        Dim i As Integer
        ReDim Me.x(px.Length - 1)
        For i = 0 To px.Length - 1
            Me.x(i) = px(i)
        Next
        bHomo = pb
        If bHomo = True Then x(0) = 1
    End Sub

    ''' <summary>
    ''' Mismatched lengths return a zero vector of lh's length. For a homogeneous lh, both operands
    ''' are divided by their weights and element 0 is skipped, leaving weight 1: (2, 2, 4, 6) + (1,
    ''' 1, 1, 1) gives (1, 2, 3, 4).
    ''' </summary>
    Public Shared Operator +(ByVal lh As Vector, ByVal rh As Vector) As Vector
        Dim i As Integer
        Dim dRet As New Vector(lh.x.Length, lh.bHomo)
        If lh.x.Length <> rh.x.Length Then
            Dim a As New Vector(lh.x.Length, lh.bHomo)      'Exception
            Return a
        End If
        i = 0
        Dim lhh As Vector = lh.Clone                            'Need Caution for Homogeneous Coordinate
        Dim rhh As Vector = rh.Clone
        If lhh.bHomo = True Then    'Homogeneous Coordinate
            i = 1
            lhh = lhh.Homogeneous()
            rhh = rhh.Homogeneous()
        End If
        For i = i To lhh.x.Length - 1
            dRet.x(i) = lhh.x(i) + rhh.x(i)
        Next
        Return dRet
    End Operator
    ''' <summary>
    ''' Same rules as operator +, subtracting element by element.
    ''' </summary>
    Public Shared Operator -(ByVal lh As Vector, ByVal rh As Vector) As Vector
        Dim i As Integer
        Dim dRet As New Vector(lh.x.Length, lh.bHomo)
        If lh.x.Length <> rh.x.Length Then
            Dim a As New Vector(lh.x.Length, lh.bHomo)      'Exception
            Return a
        End If
        i = 0
        Dim lhh As Vector = lh.Clone                            'Need Caution for Homogeneous Coordinate
        Dim rhh As Vector = rh.Clone
        If lhh.bHomo = True Then    'Homogeneous Coordinate
            i = 1
            lhh = lhh.Homogeneous()
            rhh = rhh.Homogeneous()
        End If
        For i = i To lhh.x.Length - 1
            dRet.x(i) = lhh.x(i) - rhh.x(i)
        Next
        Return dRet
    End Operator

    ''' <summary>
    ''' Dot product: mismatched lengths give 0, and a homogeneous lh skips the weights after
    ''' dividing by them.
    ''' </summary>
    Public Shared Operator *(ByVal lh As Vector, ByVal rh As Vector) As Double      'Dot
        Dim i As Integer
        Dim dRet As Double = 0
        If lh.x.Length <> rh.x.Length Then
            Return dRet
        End If
        i = 0
        Dim lhh As Vector = lh.Clone
        Dim rhh As Vector = rh.Clone
        If lhh.bHomo = True Then    'Homogeneous Coordinate
            i = 1
            lhh = lhh.Homogeneous()
            rhh = rhh.Homogeneous()
        End If
        For i = i To lhh.x.Length - 1
            dRet += lhh.x(i) * rhh.x(i)
        Next
        Return dRet
    End Operator
    ''' <summary>
    ''' Sums the ratios lh(i)/rh(i). As soon as any divisor element is 0 it returns 0, dropping what
    ''' was summed so far.
    ''' </summary>
    Public Shared Operator /(ByVal lh As Vector, ByVal rh As Vector) As Double
        Dim i As Integer
        Dim dRet As Double = 0
        If lh.x.Length <> rh.x.Length Then
            Return dRet
        End If
        i = 0
        Dim lhh As Vector = lh.Clone
        Dim rhh As Vector = rh.Clone
        If lhh.bHomo = True Then    'Homogeneous Coordinate
            i = 1
            lhh = lhh.Homogeneous()
            rhh = rhh.Homogeneous()
        End If
        For i = i To lhh.x.Length - 1
            If rhh.x(i) = 0 Then
                Return 0
            End If
            dRet += lhh.x(i) / rhh.x(i)
        Next
        Return dRet
    End Operator
    ''' <summary>
    ''' The matrix must be square with lh's size, or a zero vector is returned. Result element i is
    ''' lh dotted with row i of TransposedMat's result. For a homogeneous lh, the divided copy is
    ''' unflagged so the weight enters each dot, and the result is flagged but has element 0
    ''' computed, not set to 1.
    ''' </summary>
    Public Shared Operator *(ByVal lh As Vector, ByVal rh As Matrix) As Vector      'CAUTION:matrix only
        Dim dRet As New Vector(lh.x.Length, lh.bHomo)
        If Not (lh.x.Length = rh.x.Length) Or Not (lh.x.Length = rh.x(0).x.Length) Then
            Dim a As New Vector(lh.x.Length, lh.bHomo)      'Exception
            Return a
        End If
        Dim lhh As Vector = lh.Clone
        If lhh.bHomo = True Then
            lhh = lhh.Homogeneous()
            lhh.bHomo = False
            dRet.bHomo = True
        End If
        Dim i As Integer
        Dim rh_t As Matrix = rh.TransposedMat
        For i = 0 To lhh.x.Length - 1
            dRet.x(i) = lhh * rh_t.x(i)
        Next
        Return dRet
    End Operator
    ''' <summary>
    ''' Same shape as the matrix product above, but each element is the ratio sum from operator /
    ''' between vectors.
    ''' </summary>
    Public Shared Operator /(ByVal lh As Vector, ByVal rh As Matrix) As Vector      'CAUTION:matrix only
        Dim dRet As New Vector(lh.x.Length, lh.bHomo)
        If Not (lh.x.Length = rh.x.Length) Or Not (lh.x.Length = rh.x(0).x.Length) Then
            Dim a As New Vector(lh.x.Length, lh.bHomo)      'Exception
            Return a
        End If
        Dim lhh As Vector = lh.Clone
        If lhh.bHomo = True Then
            lhh = lhh.Homogeneous()
            lhh.bHomo = False
            dRet.bHomo = True
        End If
        Dim i As Integer
        Dim rh_t As Matrix = rh.TransposedMat
        For i = 0 To lhh.x.Length - 1
            dRet.x(i) = lhh / rh_t.x(i)
        Next
        Return dRet
    End Operator

    ''' <summary>
    ''' Adds the scalar to every element, or only to elements 1 onward after dividing by the weight
    ''' when lh is homogeneous; the four scalar operators share this pattern.
    ''' </summary>
    Public Shared Operator +(ByVal lh As Vector, ByVal rh As Double) As Vector    'up-to-down
        Dim i As Integer
        Dim dRet As New Vector(lh.x.Length, lh.bHomo)
        i = 0
        Dim lhh As Vector = lh.Clone
        Dim rhh As Double = rh
        If lhh.bHomo = True Then    'Homogeneous Coordinate
            i = 1
            lhh = lhh.Homogeneous()
        End If
        For i = i To lhh.x.Length - 1
            dRet.x(i) = lhh.x(i) + rhh
        Next
        Return dRet
    End Operator
    Public Shared Operator -(ByVal lh As Vector, ByVal rh As Double) As Vector    'up-to-down
        Dim i As Integer
        Dim dRet As New Vector(lh.x.Length, lh.bHomo)
        i = 0
        Dim lhh As Vector = lh.Clone
        Dim rhh As Double = rh
        If lhh.bHomo = True Then    'Homogeneous Coordinate
            i = 1
            lhh = lhh.Homogeneous()
        End If
        For i = i To lhh.x.Length - 1
            dRet.x(i) = lhh.x(i) - rhh
        Next
        Return dRet
    End Operator
    Public Shared Operator *(ByVal lh As Vector, ByVal rh As Double) As Vector    'up-to-down
        Dim i As Integer
        Dim dRet As New Vector(lh.x.Length, lh.bHomo)
        i = 0
        Dim lhh As Vector = lh.Clone
        Dim rhh As Double = rh
        If lhh.bHomo = True Then    'Homogeneous Coordinate
            i = 1
            lhh = lhh.Homogeneous()
        End If
        For i = i To lhh.x.Length - 1
            dRet.x(i) = lhh.x(i) * rhh
        Next
        Return dRet
    End Operator
    Public Shared Operator /(ByVal lh As Vector, ByVal rh As Double) As Vector    'up-to-down
        Dim i As Integer
        Dim dRet As New Vector(lh.x.Length, lh.bHomo)
        ' A zero divisor returns a zero vector, and NormalVec and ProjectAxis rely on this for
        ' zero-length input.
        If rh = 0 Then
            Dim a As New Vector(lh.x.Length, lh.bHomo)      'Exception
            Return a
        End If
        i = 0
        Dim lhh As Vector = lh.Clone
        Dim rhh As Double = rh
        If lhh.bHomo = True Then    'Homogeneous Coordinate
            i = 1
            lhh = lhh.Homogeneous()
        End If
        For i = i To lhh.x.Length - 1
            dRet.x(i) = lhh.x(i) / rhh
        Next
        Return dRet
    End Operator

    ''' <summary>
    ''' Same product as operator * between vectors, but without the length check, so rh needs at
    ''' least as many elements as this vector.
    ''' </summary>
    Function Dot(ByVal rh As Vector) As Double      'Dot
        Dim i As Integer
        Dim dRet As Double = 0
        i = 0
        Dim lhh As Vector = Me.Clone
        Dim rhh As Vector = rh.Clone
        If lhh.bHomo = True Then    'Homogeneous Coordinate
            i = 1
            lhh = lhh.Homogeneous()
            rhh = rhh.Homogeneous()
        End If
        For i = i To lhh.x.Length - 1
            dRet += lhh.x(i) * rhh.x(i)
        Next
        Return dRet
    End Function
    ''' <summary>
    ''' Positive when rh is counterclockwise from this vector: (1, 0) with (0, 1) gives 1. Anything
    ''' but two 2-element vectors gives 0.
    ''' </summary>
    Public Function Cross2D(ByVal rh As Vector) As Double      'Cross'2D
        If Me.x.Length <> 2 Or Me.x.Length <> rh.x.Length Then
            Return 0
        End If
        Return Me.x(0) * rh.x(1) - Me.x(1) * rh.x(0)
    End Function
    Public Function Cross(ByVal rh As Vector) As Vector      'Cross'3D
        Dim lh As Vector = Me.Clone
        Dim dRet(2) As Double
        ' And binds tighter than Or, so this accepts 3 or 4 elements with equal lengths. A
        ' non-homogeneous 4-element vector uses its first three elements.
        If lh.x.Length <> 3 And lh.x.Length <> 4 Or lh.x.Length <> rh.x.Length Then
            Dim a As New Vector(lh.x.Length, lh.bHomo)      'Exception
            Return a
        End If
        Dim lhh As Vector = lh.Clone
        Dim rhh As Vector = rh.Clone
        If lhh.bHomo = True Then    'Homogeneous Coordinate
            lhh = lhh.Homogeneous().ToNormal
            rhh = rhh.Homogeneous().ToNormal
        End If
        dRet(0) = lhh.x(1) * rhh.x(2) - lhh.x(2) * rhh.x(1)
        dRet(1) = lhh.x(2) * rhh.x(0) - lhh.x(0) * rhh.x(2)
        dRet(2) = lhh.x(0) * rhh.x(1) - lhh.x(1) * rhh.x(0)
        Dim ret As New Vector(dRet)
        ' The 3-element result gets a weight back when this vector is flagged: (1, 0, 0) x (0, 1,
        ' 0) gives (0, 0, 1), or (1, 0, 0, 1) in homogeneous form.
        If lh.bHomo = True Then
            ret = ret.ToHomo()
        End If
        Return ret
    End Function
    ''' <summary>
    ''' With the flag set, the constructor puts 1 in element 0, so the homogeneous zero is the
    ''' origin and not all zeros.
    ''' </summary>
    Public Function ZeroVec() As Vector
        Dim dRet(x.Length - 1) As Double
        Dim i As Integer
        For i = 0 To x.Length - 1
            dRet(i) = 0
        Next
        Dim ret As New Vector(dRet, bHomo)
        Return ret
    End Function
    ''' <summary>
    ''' An index past the end yields the zero vector; on a homogeneous vector, index 0 gives only
    ''' the weight, (1, 0, 0, 0).
    ''' </summary>
    Public Function UnitVec(ByVal a As Integer) As Vector
        Dim dRet As Vector
        If x.Length - 1 < a Then
            dRet = ZeroVec()
        Else
            dRet = ZeroVec()
            dRet.x(a) = 1
            If dRet.bHomo = True Then
                dRet.x(0) = 1
            End If
        End If
        Return dRet
    End Function
    ''' <summary>
    ''' Divides by the length; a zero-length vector stays zero through the guard in operator /.
    ''' </summary>
    Public Function NormalVec() As Vector
        Dim dRet As Vector = Me / Abs()
        Return dRet
    End Function
    ''' <summary>
    ''' Unit direction pointing from this vector toward a.
    ''' </summary>
    Public Function NormalVec(ByVal a As Vector) As Vector       '(this) ->  (normal vector) -> a
        Return (a - Me).NormalVec
    End Function
    Public Function SquareAbs() As Double
        Dim i As Integer
        Dim dRet As Double = 0
        i = 0
        Dim lhh As Vector = Me.Clone
        If lhh.bHomo = True Then    'Homogeneous Coordinate
            i = 1
            lhh = lhh.Homogeneous()
        End If
        For i = i To lhh.x.Length - 1
            dRet += lhh.x(i) * lhh.x(i)
        Next
        Return dRet
    End Function
    Public Function Abs() As Double
        Dim dRet As Double = Math.Sqrt(SquareAbs())
        Return dRet
    End Function
    ''' <summary>
    ''' Each element is divided by the total length with the weight skipped, so a zero-length vector
    ''' gives NaN elements.
    ''' </summary>
    Public Function DirectionCosine() As Vector   '  (cos, cos, cos)

        Dim dRet As New Vector(x.Length, bHomo)
        Dim abs1 As Double = Abs()
        Dim i As Integer
        i = 0
        Dim lhh As Vector = Me.Clone
        If lhh.bHomo = True Then    'Homogeneous Coordinate
            i = 1
            lhh = lhh.Homogeneous()
        End If
        For i = i To lhh.x.Length - 1
            dRet.x(i) = lhh.x(i) / abs1
        Next
        Return dRet
    End Function
    ''' <summary>
    ''' Acos gives an unsigned angle in [0, pi], which is negated in 2D when rh is clockwise, so 2D
    ''' results span (-pi, pi]: (1, 0) against (0, -1) gives -pi/2.
    ''' </summary>
    Public Function Theta(ByVal rh As Vector) As Double
        Dim sign As Double = 1      'When Space is 2D, This value will be -1
        Dim dRet As Double = 0
        If x.Length = 2 Then
            Dim dCross As Double = Cross2D(rh)
            If dCross < 0 Then
                sign = -1
            End If
        End If
        ' Rounding can take the ratio of (anti)parallel vectors just past ±1, where Acos gives NaN.
        dRet = Math.Max(-1, Math.Min(1, Dot(rh) / (Abs() * rh.Abs)))
        Return Math.Acos(dRet) * sign
    End Function
    ''' <summary>
    ''' True when the angle lies in (-pi/2, pi/2], so exactly pi/2 counts and exactly -pi/2 does
    ''' not.
    ''' </summary>
    Public Function ThetaN(ByVal rh As Vector) As Boolean
        Dim f As Double
        f = Theta(rh)
        If f <= (-Math.PI / 2) Or (Math.PI / 2) < f Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Counterclockwise for positive theta: (1, 0) by pi/2 gives about (0, 1). The 2D result
    ''' carries no flag, and other lengths return a zero vector.
    ''' </summary>
    Public Function Rot(ByVal theta As Double) As Vector       'only 2D
        If x.Length <> 2 Then
            Dim a As New Vector(x.Length, bHomo)
            Return a
        End If
        Dim dRet(1) As Double
        dRet(0) = x(0) * Math.Cos(theta) - x(1) * Math.Sin(theta)
        dRet(1) = x(0) * Math.Sin(theta) + x(1) * Math.Cos(theta)
        Return New Vector(dRet)
    End Function
    ''' <summary>
    ''' Rodrigues: v cos t + (k x v) sin t + k (k . v)(1 - cos t), with k the normalised axis read
    ''' from axis.x(0) to x(2), or from x(1) to x(3) of a homogeneous axis. Rotating (1, 0, 0)
    ''' about (0, 0, 1) by pi/2 gives (0, 1, 0). A four-element input comes back with weight 1.
    ''' </summary>
    Public Function RotAxis(ByVal axis As Vector, ByVal theta As Double) As Vector       'only 3D or 3D homo
        If Not (x.Length = 3 Or x.Length = 4) Or x.Length <> axis.x.Length Then
            Dim a As New Vector(x.Length, bHomo)        'Exception
            Return a
        End If
        Dim vObj As Vector = Me.Clone
        If vObj.bHomo = True Then
            vObj = vObj.Homogeneous().ToNormal
        End If
        If axis.bHomo = True Then
            axis = axis.Homogeneous().ToNormal
        End If
        '   Rodrigues' Formula
        axis = axis / axis.Abs
        Dim coefU(2) As Double
        coefU(0) = vObj.x(0)
        coefU(1) = vObj.x(1)
        coefU(2) = vObj.x(2)
        Dim vRetU As Vector = New Vector(coefU) * Math.Cos(theta)

        Dim coefV(2) As Double
        coefV(0) = -axis.x(2) * vObj.x(1) + axis.x(1) * vObj.x(2)
        coefV(1) = axis.x(2) * vObj.x(0) + -axis.x(0) * vObj.x(2)
        coefV(2) = -axis.x(1) * vObj.x(0) + axis.x(0) * vObj.x(1) + 0
        Dim vRetV As Vector = New Vector(coefV) * Math.Sin(theta)

        Dim coefW(2) As Double
        coefW(0) = axis.x(0) * axis.x(0) * vObj.x(0) + axis.x(0) * axis.x(1) * vObj.x(1) + axis.x(0) * axis.x(2) * vObj.x(2)
        coefW(1) = axis.x(1) * axis.x(0) * vObj.x(0) + axis.x(1) * axis.x(1) * vObj.x(1) + axis.x(1) * axis.x(2) * vObj.x(2)
        coefW(2) = axis.x(2) * axis.x(0) * vObj.x(0) + axis.x(2) * axis.x(1) * vObj.x(1) + axis.x(2) * axis.x(2) * vObj.x(2)
        Dim vRetW As Vector = New Vector(coefW) * (1 - Math.Cos(theta))

        ' The three terms are plain unflagged 3-element vectors, so the sums add every element.
        Dim ret As Vector = vRetU + vRetV + vRetW
        If x.Length = 4 Then
            ret = ret.ToHomo()
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Both vectors must have four elements. Quaternion.RotAxis gives a rotation quaternion, Rot
    ''' makes it a 4x4 matrix whose row and column 0 keep the weight, and the divided copy is
    ''' multiplied through the Matrix * Vector operator.
    ''' </summary>
    Public Function RotAxisQuat(ByVal axis As Vector, ByVal theta As Double) As Vector       'only 3D homo
        If Not (x.Length = 4 And x.Length = axis.x.Length) Then
            Dim a As New Vector(x.Length, bHomo)        'Exception
            Return a
        End If
        '   Quaternion Implementation.
        Dim qt As New Quaternion
        Dim lhh As Vector = Me.Clone
        lhh = lhh.Homogeneous
        Dim mat As New Matrix(4)
        mat = mat.UnitMat
        mat = qt.RotAxis(axis, theta).Rot
        lhh = mat * lhh
        Return lhh
    End Function
    ''' <summary>
    ''' Orthogonal projection axis (v . axis) / |axis|^2: (3, 4) onto (1, 0) gives (3, 0). A zero
    ''' axis gives a zero vector through operator /, and so do mismatched lengths.
    ''' </summary>
    Public Function ProjectAxis(ByVal axis As Vector) As Vector   'right-angle projection only
        If x.Length <> axis.x.Length Then
            Dim dRet As New Vector(x.Length, bHomo)
            Return dRet
        End If
        Return axis * Dot(axis) / axis.SquareAbs
    End Function


    ''' <summary>
    ''' The instance is not read. The distance from p to the line through a and b is the square root
    ''' of |p - a|^2 minus the squared projection on b - a: p = (3, 4), a = (0, 0), b = (1, 0) gives
    ''' sqrt(25 - 9) = 4.
    ''' </summary>
    Public Function DistanceDotLine(ByVal p As Vector, ByVal a As Vector, ByVal b As Vector) As Double    'a --> b is line.
        Dim vl As Vector = b - a
        Dim vp As Vector = p - a
        Dim o As Double = vp.Abs
        Dim pa As Double = vp.ProjectAxis(vl).Abs
        ' Rounding can make the projection slightly longer than the vector, which would make the
        ' square root NaN.
        If o < pa Then
            Return 0
        End If
        Return Math.Sqrt(o * o - pa * pa)
    End Function
    ''' <summary>
    ''' Finds the closest points of lines a0-a1 and b0-b1 and returns them through reta and retb,
    ''' with their distance. A line with equal ends takes the other line's direction reversed, so it
    ''' lands in the parallel branch; two such lines give the point distance.
    ''' </summary>
    Public Function DistancePointLineLine(ByRef reta As Vector, ByRef retb As Vector, ByVal a0 As Vector, ByVal a1 As Vector, ByVal b0 As Vector, ByVal b1 As Vector) As Double    'a --> b is line.
        Dim o As Double = 0
        '   line a
        Dim b As Double
        Dim c As Double
        Dim a0b0 As Vector = b0 - a0
        Dim b0a0 As Vector = a0 - b0
        Dim va As Vector = a0.NormalVec(a1)
        Dim vb As Vector
        If b0 = b1 Then
            vb = va * -1
        Else
            vb = b0.NormalVec(b1)
        End If
        If a0 = a1 Then
            If b0 = b1 Then
                reta = a0
                retb = b0
                Return a0b0.Abs
            End If
            va = vb * -1
        End If

        ' Parallel or antiparallel unit directions would make the formulas below divide by zero.
        ' Rounding can leave the squared dot a few units in the last place off 1, so lines within
        ' about 1e-6 rad of parallel count as parallel.
        If Math.Abs(1 - va.Dot(vb) * va.Dot(vb)) < 0.000000000001 Then
            ' In this branch, reta and retb are only the start points, not closest points.
            reta = a0
            retb = b0
            Return DistanceDotLine(b0, a0, a1)
        End If

        ' With d = va . vb, b and c place the closest points at a0 + b va and b0 + c vb, solving
        ' both perpendicularity conditions. For a from (0,0,0) to (1,0,0) and b from (0,0,1) to
        ' (0,1,1), d = 0 and b = c = 0.
        b = 1 / (1 - va.Dot(vb) * va.Dot(vb)) * (va.Dot(a0b0) + va.Dot(vb) * vb.Dot(b0a0))
        c = 1 / (1 - va.Dot(vb) * va.Dot(vb)) * (vb.Dot(b0a0) + va.Dot(vb) * va.Dot(a0b0))

        ' Expands |a0 + b va - b0 - c vb|^2 term by term, with va and vb taken as unit so their
        ' squares appear as b^2 and c^2; the example gives o = 1.
        o = a0.Abs * a0.Abs + b * b + 2 * b * va.Dot(a0) + b0.Abs * b0.Abs + c * c + 2 * c * vb.Dot(b0) - 2 * a0.Dot(b0) - 2 * b * va.Dot(b0) - 2 * c * vb.Dot(a0) - 2 * b * c * va.Dot(vb)
        reta = a0 + va * b
        retb = b0 + vb * c

        Return Math.Sqrt(o)
    End Function
    ''' <summary>
    ''' Reports a crossing only when the distance is exactly 0, so lines that meet only up to
    ''' rounding report False; reta and retb are filled either way.
    ''' </summary>
    Public Function PointLineLine(ByRef reta As Vector, ByRef retb As Vector, ByVal a0 As Vector, ByVal a1 As Vector, ByVal b0 As Vector, ByVal b1 As Vector) As Boolean
        Dim d As Double

        d = DistancePointLineLine(reta, retb, a0, a1, b0, b1)
        If d <> 0 Then
            Return False    'Not Cross
        End If
        Return True         'Cross
    End Function
    ''' <summary>
    ''' Same distance, with the closest points discarded.
    ''' </summary>
    Public Function DistanceLineLine(ByVal a0 As Vector, ByVal a1 As Vector, ByVal b0 As Vector, ByVal b1 As Vector) As Double
        Dim reta As New Vector(a0.x.Length, a0.bHomo)
        Dim retb As New Vector(a0.x.Length, a0.bHomo)

        Return DistancePointLineLine(reta, retb, a0, a1, b0, b1)
    End Function

    ''' <summary>
    ''' Divides every element by element 0 whatever the flag, so the result has weight 1: (2, 4, 6,
    ''' 8) gives (1, 2, 3, 4). A zero weight gives infinities or NaN.
    ''' </summary>
    Public Function Homogeneous() As Vector
        Dim i As Integer
        Dim dRet As New Vector(x.Length, bHomo)
        For i = 0 To x.Length - 1
            dRet.x(i) = x(i) / x(0)
        Next
        Return dRet
    End Function
    ''' <summary>
    ''' Up to three elements get a weight of 1 prepended: (3, 4, 5) gives (1, 3, 4, 5). Longer input
    ''' drops element 0 and keeps elements 1 to 3 undivided, so (2, 6, 8, 10) gives (1, 6, 8, 10).
    ''' </summary>
    Public Function ToHomo() As Vector
        Dim i As Integer
        Dim n As Integer = x.Length
        Dim shift As Integer = 0
        If n > 3 Then
            shift = 1
            n = 3
        End If
        Dim dRet As New Vector(n + 1, True)
        dRet.x(0) = 1
        For i = 0 To n - 1
            dRet.x(i + 1) = x(i + shift)
        Next
        Return dRet
    End Function
    ''' <summary>
    ''' Drops the weight after dividing by it, giving an unflagged vector one element shorter: (2,
    ''' 4, 6, 8) gives (2, 3, 4).
    ''' </summary>
    Public Function ToNormal() As Vector
        Dim dRet As New Vector(x.Length - 1)
        Dim i As Integer
        For i = 1 To x.Length - 1
            dRet.x(i - 1) = x(i) / x(0)
        Next
        Return dRet
    End Function
    ''' <summary>
    ''' Reads elements 0 to 3 whatever the flag. Any non-zero input gives a unit quaternion, since
    ''' (b - a)^2 + 4ab = (a + b)^2 with a = x0^2 and b the sum of the other squares. A zero vector
    ''' gives NaN. It undoes Quaternion.Sphere4D: (0.7071, 0.7071, 0, 0) gives back (0, 1, 0, 0).
    ''' </summary>
    Public Function Sphere4D() As Quaternion 'CAUTION:[0]usually on 3D sphere
        Dim dRet As New Quaternion
        Dim i As Integer
        Dim sum As Double = 0
        i = 0
        While i <= 3
            sum += x(i) * x(i)
            i += 1
        End While

        dRet.q.x(0) = -x(0) * x(0)
        i = 1
        While i <= 3
            dRet.q.x(0) += x(i) * x(i)
            i += 1
        End While
        dRet.q.x(0) /= sum
        i = 1
        While i <= 3
            dRet.q.x(i) = 2 * x(0) * x(i) / sum
            i += 1
        End While
        Return dRet
    End Function
End Class
