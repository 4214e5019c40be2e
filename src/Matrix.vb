''' <summary>
''' Stores a matrix as an array of row Vectors and provides value equality, element-wise and
''' row-by-column operators, and numeric routines built on them. These routines are LU and
''' Gauss–Jordan inversion, determinants, Jacobi rotation for eigenvalues and eigenvectors,
''' axis-angle rotation matrices, homogeneous scaling and conversion to a Quaternion. Inversion
''' appends an identity block to a work matrix, reduces it in place and copies out the right half.
''' SubLUD and SimEQ overwrite the matrix they work on, so their callers hand them work copies.
''' Index 0 serves as the homogeneous slot: Homogeneous divides by element (0,0), and the 4-size
''' paths in RotAxisMat, Quaternion and NormalRotMat keep the spatial part in indices 1..3. Size
''' mismatches and singular inputs mostly produce a fresh matrix or a nonzero return code rather
''' than an exception.
''' </summary>
Public Class Matrix
    Implements IComparable, ICloneable
#Region "===== 定義 ====="
    ''' <summary>
    ''' Row array: x(m).x(n) is row m, column n. The row count is x.Length, and every method takes
    ''' the column count from row 0 alone.
    ''' </summary>
    Public x() As Vector
#End Region
#Region "===== クローン ====="
    ''' <summary>
    ''' Each row is cloned here, and the constructor clones it again, so the copy shares no row
    ''' Vector with this matrix.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim mx(x.Length - 1) As Vector
        Dim m As Integer
        For m = 0 To x.Length - 1
            mx(m) = CType(x(m).Clone(), Vector)
        Next
        Return New Matrix(mx)
    End Function
#End Region
#Region "===== 比較 ====="
    ' 等しければ０を返す
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Returns a bit mask rather than an ordering, and zero means equal. Bit 0 marks a
        ' different row count or a different row-0 length. Bit m+1 marks that row m differs under
        ' Vector's <> operator, and only rows present in both matrices are compared. Example: a
        ' difference only in row 2 gives 2 << 2 = 8. From row 30 on, every row maps to 2 << 30,
        ' the sign bit.
        Dim comp As Integer = 0
        Dim lh As Matrix = Me
        Dim rh As Matrix = CType(obj, Matrix)
        ' Or evaluates both sides, so both matrices need at least one row before the column counts
        ' can be compared.
        If lh.x.Length <> rh.x.Length Or lh.x(0).x.Length <> rh.x(0).x.Length Then
            comp = comp Or 1 ' 行数か列数が違う
        End If
        Dim m As Integer
        For m = 0 To Math.Min(lh.x.Length, rh.x.Length) - 1
            If lh.x(m) <> rh.x(m) Then
                comp = comp Or (2 << Math.Min(m, 30)) ' m 行が違う
            End If
        Next
        Return comp
    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' A non-Matrix argument returns False here, before CompareTo's CType cast can throw.
        If Not TypeOf obj Is Matrix Then
            Return False
        End If
        Dim comp As Integer = CompareTo(obj)
        If comp = 0 Then
            Return True
        Else : Return False
        End If
    End Function
    ''' <summary>
    ''' Equality means CompareTo returns exactly zero, so any size or row difference makes the
    ''' matrices unequal.
    ''' </summary>
    Public Shared Operator =(ByVal lh As Matrix, ByVal rh As Matrix) As Boolean
        Dim comp As Integer = lh.CompareTo(rh)
        If comp = 0 Then
            Return True
        Else : Return False
        End If
    End Operator
    Public Shared Operator <>(ByVal lh As Matrix, ByVal rh As Matrix) As Boolean
        Return Not (lh = rh)
    End Operator
#End Region
#Region "===== New ====="
    ''' <summary>
    ''' Builds m rows, each from New Vector(n).
    ''' </summary>
    Public Sub New(ByVal m As Integer, ByVal n As Integer)
        ReDim Me.x(m - 1)
        Dim i As Integer
        For i = 0 To m - 1
            Me.x(i) = New Vector(n)
        Next
    End Sub
    ''' <summary>
    ''' Each row is cloned, so later changes to px's Vectors do not reach this matrix; an empty px
    ''' gives an empty row array.
    ''' </summary>
    Public Sub New(ByVal px() As Vector)
        ReDim Me.x(px.Length - 1)
        Dim m As Integer
        For m = 0 To px.Length - 1
            Me.x(m) = CType(px(m).Clone, Vector)
        Next
    End Sub
    ''' <summary>
    ''' Copies only the top-left m×n block of px, so px must have at least m rows and n columns.
    ''' </summary>
    Public Sub New(ByVal px(,) As Double, ByVal m As Integer, ByVal n As Integer)
        Dim mx As Integer
        Dim nx As Integer
        ReDim Me.x(m - 1)
        For mx = 0 To m - 1
            Dim vx(n - 1) As Double
            For nx = 0 To n - 1
                vx(nx) = px(mx, nx)
            Next
            Me.x(mx) = New Vector(vx)
        Next
    End Sub
    Public Sub New(ByVal n As Integer)
        ReDim Me.x(n - 1)
        Dim m As Integer
        For m = 0 To n - 1
            Me.x(m) = New Vector(n)
        Next
    End Sub
#End Region
#Region "===== 四則演算 ====="
    ''' <summary>
    ''' The matrix operators need lh to be square and to have the same row count as rh; rh's column
    ''' count is not checked. On a mismatch they return a fresh square matrix of lh's size. Addition
    ''' combines rows through Vector's + operator.
    ''' </summary>
    Public Shared Operator +(ByVal lh As Matrix, ByVal rh As Matrix) As Matrix
        Dim sum As New Matrix(lh.x.Length)
        If lh.x.Length <> rh.x.Length Or lh.x.Length <> lh.x(0).x.Length Then
            Return New Matrix(lh.x.Length)
        End If
        Dim m As Integer
        For m = 0 To lh.x.Length - 1
            sum.x(m) = lh.x(m) + rh.x(m)
        Next
        Return sum
    End Operator
    Public Shared Operator -(ByVal lh As Matrix, ByVal rh As Matrix) As Matrix
        Dim sub0 As New Matrix(lh.x.Length)
        If lh.x.Length <> rh.x.Length Or lh.x.Length <> lh.x(0).x.Length Then
            Return New Matrix(lh.x.Length)
        End If
        Dim m As Integer
        For m = 0 To lh.x.Length - 1
            sub0.x(m) = lh.x(m) - rh.x(m)
        Next
        Return sub0
    End Operator
    ''' <summary>
    ''' Element (m,n) combines row m of lh with row n of rh's transpose, which is column n of rh,
    ''' through Vector * Vector giving a Double. Transposing once up front lets each column be read
    ''' as a row.
    ''' </summary>
    Public Shared Operator *(ByVal lh As Matrix, ByVal rh As Matrix) As Matrix
        Dim mul As New Matrix(lh.x.Length)
        If lh.x.Length <> rh.x.Length Or lh.x.Length <> lh.x(0).x.Length Then
            Return New Matrix(lh.x.Length)
        End If
        Dim m As Integer, n As Integer
        Dim mxt As Matrix = rh.TransposedMat()
        For m = 0 To lh.x.Length - 1
            For n = 0 To lh.x.Length - 1
                mul.x(m).x(n) = lh.x(m) * mxt.x(n)
            Next
        Next
        Return mul
    End Operator
    ''' <summary>
    ''' Uses the same row-by-column pairing as the product, but through Vector / Vector.
    ''' </summary>
    Public Shared Operator /(ByVal lh As Matrix, ByVal rh As Matrix) As Matrix
        Dim div As New Matrix(lh.x.Length)
        If lh.x.Length <> rh.x.Length Or lh.x.Length <> lh.x(0).x.Length Then
            Return New Matrix(lh.x.Length)
        End If
        Dim m As Integer, n As Integer
        Dim mxt As Matrix = rh.TransposedMat()
        For m = 0 To lh.x.Length - 1
            For n = 0 To lh.x.Length - 1
                div.x(m).x(n) = lh.x(m) / mxt.x(n)
            Next
        Next
        Return div
    End Operator
    ''' <summary>
    ''' The vector length must equal the row count, or a fresh Vector is returned. A vector flagged
    ''' bHomo is converted with Homogeneous() on a clone, and that flag is cleared on the clone so
    ''' the row operators treat it as plain values. The result is flagged bHomo instead. Element m
    ''' is row m combined with the converted vector, and the loop runs over the converted length.
    ''' </summary>
    Public Shared Operator *(ByVal lh As Matrix, ByVal rh As Vector) As Vector
        Dim v As New Vector(rh.x.Length)
        If lh.x.Length <> rh.x.Length Then
            Return New Vector(rh.x.Length)
        End If
        Dim ax As Vector = CType(rh.Clone(), Vector)
        If ax.bHomo = True Then
            ax = ax.Homogeneous()
            ax.bHomo = False
            v.bHomo = True
        End If
        Dim m As Integer
        For m = 0 To ax.x.Length - 1
            v.x(m) = lh.x(m) * ax
        Next
        Return v
    End Operator
    ''' <summary>
    ''' Same flow as the product above, with each row paired with the vector through Vector /
    ''' Vector.
    ''' </summary>
    Public Shared Operator /(ByVal lh As Matrix, ByVal rh As Vector) As Vector
        Dim v As New Vector(rh.x.Length)
        If lh.x.Length <> rh.x.Length Then
            Return New Vector(rh.x.Length)
        End If
        Dim ax As Vector = CType(rh.Clone(), Vector)
        If ax.bHomo = True Then
            ax = ax.Homogeneous()
            ax.bHomo = False
            v.bHomo = True
        End If
        Dim m As Integer
        For m = 0 To ax.x.Length - 1
            v.x(m) = lh.x(m) / ax
        Next
        Return v
    End Operator
    ''' <summary>
    ''' The scalar operators apply Vector's scalar operator to every row, replacing each row of the
    ''' fresh result.
    ''' </summary>
    Public Shared Operator +(ByVal lh As Matrix, ByVal rh As Double) As Matrix
        Dim sum As New Matrix(lh.x.Length)
        Dim m As Integer
        For m = 0 To lh.x.Length - 1
            sum.x(m) = lh.x(m) + rh
        Next
        Return sum
    End Operator
    Public Shared Operator -(ByVal lh As Matrix, ByVal rh As Double) As Matrix
        Dim sub0 As New Matrix(lh.x.Length)
        Dim m As Integer
        For m = 0 To lh.x.Length - 1
            sub0.x(m) = lh.x(m) - rh
        Next
        Return sub0
    End Operator
    Public Shared Operator *(ByVal lh As Matrix, ByVal rh As Double) As Matrix
        Dim mul As New Matrix(lh.x.Length)
        Dim m As Integer
        For m = 0 To lh.x.Length - 1
            mul.x(m) = lh.x(m) * rh
        Next
        Return mul
    End Operator
    Public Shared Operator /(ByVal lh As Matrix, ByVal rh As Double) As Matrix
        Dim div As New Matrix(lh.x.Length)
        ' A zero divisor returns the fresh matrix unchanged instead of dividing any row.
        If rh = 0 Then
            Return div
        End If
        Dim m As Integer
        For m = 0 To lh.x.Length - 1
            div.x(m) = lh.x(m) / rh
        Next
        Return div
    End Operator
#End Region
#Region "===== 特殊な行列 ====="
    Public Function ZeroMat() As Matrix
        ' Only this matrix's row count is used.
        Return New Matrix(Me.x.Length)
    End Function
    ''' <summary>
    ''' Row m is taken from vx.UnitVec(m), where vx is a vector whose length equals the row count.
    ''' </summary>
    Public Function UnitMat() As Matrix
        Dim mx As New Matrix(Me.x.Length)
        Dim vx As New Vector(Me.x.Length)
        Dim m As Integer
        For m = 0 To Me.x.Length - 1
            mx.x(m) = vx.UnitVec(m)
        Next
        Return mx
    End Function
    ''' <summary>
    ''' The result has one row per column of row 0, and tmx(m,n) = this(n,m). Example: a 2×3 matrix
    ''' becomes 3×2, with tmx(2,1) = this(1,2).
    ''' </summary>
    Public Function TransposedMat() As Matrix
        Dim tmx As New Matrix(Me.x(0).x.Length, Me.x.Length)
        Dim m, n As Integer
        For m = 0 To Me.x(0).x.Length - 1
            For n = 0 To Me.x.Length - 1
                tmx.x(m).x(n) = Me.x(n).x(m)
            Next
        Next
        Return tmx
    End Function
#End Region
#Region "===== LU 分解 ====="
    ''' <summary>
    ''' Eliminates in place on mx, using the first m columns as coefficients and columns m..n-1 as
    ''' right-hand sides. The pivot is the first nonzero entry at or below the diagonal, not the
    ''' largest. Multipliers overwrite the eliminated entries, so mx ends with L below the diagonal
    ''' and U on and above it. Back substitution then solves the right-hand columns. Return codes: 1
    ''' for bad sizes, 2 for a zero pivot, 0 otherwise. iex returns the number of row swaps.
    ''' </summary>
    Public Function SubLUD(ByVal mx As Matrix, ByVal m As Integer, ByVal n As Integer, ByRef iex As Integer) As Integer
        iex = 0
        If m <= 0 Or m > n Then
            Return 1
        End If
        Dim k, i, j As Integer
        Dim pivot, det As Double
        If m > 1 Then
            ' Covers columns 0..m-2, since the last column has no rows below its diagonal.
            For k = 0 To m - 1 - 1
                For i = k To m - 1
                    pivot = mx.x(i).x(k)
                    If pivot <> 0 Then
                        Exit For
                    End If
                Next
                ' If the search found no nonzero entry, it ended on row m-1, whose entry in column
                ' k is zero.
                If pivot = 0 Then
                    Return 2
                End If
                ' The swap covers whole rows, including the multipliers already stored left of k,
                ' so L stays aligned with the permuted rows. Each swap counts once in iex, which
                ' fixes the determinant's sign.
                If i <> k Then
                    For j = 0 To n - 1
                        det = mx.x(k).x(j)
                        mx.x(k).x(j) = mx.x(i).x(j)
                        mx.x(i).x(j) = det
                    Next
                    iex = iex + 1
                End If
                ' Each multiplier is stored where the entry was eliminated, and the update runs
                ' over all columns to its right, including the right-hand block.
                For i = k + 1 To m - 1
                    det = mx.x(i).x(k) / pivot
                    mx.x(i).x(k) = det
                    For j = k + 1 To n - 1
                        mx.x(i).x(j) = mx.x(i).x(j) - mx.x(k).x(j) * det
                    Next
                Next
            Next
            If m = n Then
                Return 0
            End If
        End If
        ' Back substitution starts by dividing the last row's right-hand part by its diagonal.
        ' Example: with m=1, n=2 and mx = [[2,6]], elimination is skipped, pivot becomes 0.5 and
        ' mx(0,1) becomes 3.
        If mx.x(m - 1).x(m - 1) = 0 Then
            Return 2
        End If
        pivot = 1.0 / mx.x(m - 1).x(m - 1)
        For j = m To n - 1
            mx.x(m - 1).x(j) = mx.x(m - 1).x(j) * pivot
        Next
        If m = 1 Then
            Return 0
        End If
        ' Rows m-2 down to 0 subtract the already-solved rows below them and divide by their own
        ' diagonal. Only columns m and beyond change, so L and U stay readable.
        For k = m - 2 To 0 Step -1
            pivot = mx.x(k).x(k)
            For j = m To n - 1
                det = 0.0
                For i = m - 1 To k + 1 Step -1
                    det = det + mx.x(k).x(i) * mx.x(i).x(j)
                Next
                mx.x(k).x(j) = (mx.x(k).x(j) - det) / pivot
            Next
        Next
        Return 0
    End Function
    ''' <summary>
    ''' l and u must already be square matrices of this size, because only their elements are
    ''' written. On failure the method returns im.ZeroMat() and leaves l, u and dt unassigned.
    ''' Otherwise l is unit lower-triangular and u is upper-triangular, both for the row-permuted
    ''' matrix.
    ''' </summary>
    Public Function LUDMat(ByRef l As Matrix, ByRef u As Matrix, ByRef dt As Double) As Matrix
        Dim ludmx As New Matrix(Me.x.Length, Me.x.Length)
        Dim smxb As New Matrix(Me.x.Length, Me.x.Length * 2)
        Dim im As New Matrix(Me.x.Length, Me.x.Length)     ' 逆行列

        Dim iex As Integer = 0
        Dim i, j As Integer
        Dim b As Integer = Me.x.Length     ' 行数
        Dim k As Integer = b + b           ' 列数／＝行数＊２
        Dim iy As Integer
        ' Builds [A | I]. Row swaps carry the identity rows along, so the right block after back
        ' substitution solves A·X = I.
        For i = 0 To b - 1 Step 1
            For j = 0 To k - 1 Step 1
                If j < b Then
                    smxb.x(i).x(j) = Me.x(i).x(j)
                ElseIf j = i + b Then
                    smxb.x(i).x(j) = 1
                Else
                    smxb.x(i).x(j) = 0
                End If
            Next
        Next

        iy = SubLUD(smxb, b, k, iex)
        If iy <> 0 Then
            Return im.ZeroMat()              ' 正則行列がない場合
        End If

        ' The determinant is the product of U's diagonal, negated for an odd swap count. Example:
        ' [[0,1],[1,0]] needs one swap and has a U diagonal of 1, 1, so dt = -1, and the inverse
        ' block comes out as [[0,1],[1,0]].
        dt = 1
        For i = 0 To b - 1 Step 1
            For j = 0 To b - 1 Step 1
                If j < i Then
                    l.x(i).x(j) = smxb.x(i).x(j)
                    u.x(i).x(j) = 0
                ElseIf j = i Then
                    l.x(i).x(j) = 1
                    u.x(i).x(j) = smxb.x(i).x(j)
                    dt = dt * smxb.x(i).x(j)
                Else
                    l.x(i).x(j) = 0
                    u.x(i).x(j) = smxb.x(i).x(j)
                End If
            Next
        Next
        If iex Mod 2 <> 0 Then
            dt = -dt
        End If
        For i = 0 To b - 1 Step 1
            For j = 0 To b - 1 Step 1
                im.x(i).x(j) = smxb.x(i).x(j + b)
            Next
        Next

        Return im
    End Function
#End Region
#Region "===== 連立方程式を解く ====="
    ''' <summary>
    ''' Performs Gauss–Jordan elimination in place on this matrix: m equations, with columns m..n-1
    ''' as right-hand sides. Each pivot row is scaled to a diagonal of 1, then column k is cleared
    ''' in every other row, above and below. This leaves the identity on the left and the solutions
    ''' on the right. dt gets the product of the pivots, negated once per swap. On success the
    ''' method returns Me itself, not a copy.
    ''' </summary>
    Public Function SimEQ(ByVal m As Integer, ByVal n As Integer, ByRef dt As Double) As Matrix
        Dim simeqx As New Matrix(Me.x.Length, Me.x(0).x.Length)

        Dim a, amax, work As Double
        Dim k, i, j As Integer
        ' Bad sizes give dt = 0 and a fresh matrix.
        If m < 1 Or m > n Then
            dt = 0
            Call simeqx.ZeroMat()
            Return simeqx
        End If

        ' One equation: the row is divided by its first entry. Example: [[2,6]] gives [[1,3]] and
        ' dt = 2. A zero first entry gives dt = 0 and leaves the result unfilled.
        If m = 1 Then
            a = Me.x(0).x(0)
            If a <> 0 Then
                For k = 0 To n - 1 Step 1
                    simeqx.x(0).x(k) = Me.x(0).x(k) / a
                Next
                dt = a
            Else
                dt = 0
            End If

            Return simeqx
        End If

        a = 1.0
        For k = 0 To m - 1 Step 1
            ' The loop runs to m so that reaching i = m means column k has no nonzero pivot, which
            ' counts as singular.
            For i = k To m
                If i = m Then
                    dt = 0
                    Call simeqx.ZeroMat()
                    Return simeqx
                End If
                amax = Me.x(i).x(k)
                If amax <> 0 Then
                    Exit For
                End If
            Next

            If i <> k Then
                ' Only columns k onward are swapped, because earlier steps have already zeroed
                ' columns left of k in both rows.
                For j = k To n - 1 Step 1
                    work = Me.x(k).x(j)
                    Me.x(k).x(j) = Me.x(i).x(j)
                    Me.x(i).x(j) = work
                Next
                a = -a
            End If

            amax = Me.x(k).x(k)
            a = a * amax
            ' Setting the diagonal to exactly 1, rather than dividing it, avoids rounding on that
            ' entry.
            Me.x(k).x(k) = 1.0

            For j = k + 1 To n - 1 Step 1
                Me.x(k).x(j) = Me.x(k).x(j) / amax
            Next

            For i = 0 To m - 1 Step 1
                If k <> i Then
                    amax = Me.x(i).x(k)
                    Me.x(i).x(k) = 0
                    For j = k + 1 To n - 1 Step 1
                        Me.x(i).x(j) = Me.x(i).x(j) - Me.x(k).x(j) * amax
                    Next
                End If
            Next
        Next
        dt = a
        simeqx = Me       ' これで戻る！！
        Return simeqx

    End Function
#End Region
#Region "===== 逆行列を求める ====="
    ''' <summary>
    ''' Delegates to InverseMat00.
    ''' </summary>
    Public Function InverseMat(ByRef dt As Double) As Matrix
        Return InverseMat00(dt)    ' Ver.00 は速い！！
    End Function
    ' Ver.00 は速い！！
    Public Function InverseMat00(ByRef dt As Double) As Matrix
        ' Builds the k × 2k matrix [A | I], reduces it with SimEQ and copies the right half out as
        ' the inverse. dt receives SimEQ's determinant. For a singular matrix, SimEQ returns a
        ' fresh matrix, and its right half is what gets copied.
        Dim imx00 As New Matrix(Me.x.Length, Me.x.Length * 2)   ' 逆積行列用
        Dim iax00 As New Matrix(Me.x.Length, Me.x.Length)       ' 逆行列
        Dim k, n, m, i As Integer

        k = Me.x.Length     ' 次元
        ' An empty matrix returns ZeroMat() and leaves dt unassigned.
        If k < 1 Then
            Return ZeroMat()
        End If

        m = k + k
        For n = 0 To k - 1 Step 1
            For i = 0 To k - 1 Step 1
                imx00.x(n).x(i) = Me.x(n).x(i)
            Next
        Next
        For n = 0 To k - 1 Step 1
            For i = 0 To k - 1 Step 1
                If n = i Then
                    imx00.x(n).x(i + k) = 1
                Else
                    imx00.x(n).x(i + k) = 0
                End If
            Next
        Next
        imx00 = imx00.SimEQ(k, m, dt)

        For n = 0 To k - 1 Step 1
            For i = 0 To k - 1 Step 1
                iax00.x(n).x(i) = imx00.x(n).x(i + k)
            Next
        Next

        Return iax00
    End Function
    ' Ver.01 は速度が遅い！！
    Public Function InverseMat01(ByRef dt As Double) As Matrix
        ' Performs Gauss–Jordan elimination on a clone without row swaps, repeating each row
        ' operation on the unit matrix imx. Here dt is always -1. A zero diagonal entry is divided
        ' by directly, and Double division does not throw.
        dt = -1.0
        Dim imx As New Matrix(Me.x.Length, Me.x(0).x.Length)
        imx = imx.UnitMat()
        If imx.x.Length <> imx.x(0).x.Length Then    ' 行数と列数が等しくないならば
            Return imx
        End If

        Dim mxbuf As Matrix = CType(Me.Clone(), Matrix)   'Working Matrix
        Dim temp As Double
        Dim m, k, i As Integer

        For m = 0 To imx.x.Length - 1 Step 1
            temp = 1.0 / mxbuf.x(m).x(m)
            For k = 0 To imx.x.Length - 1 Step 1
                mxbuf.x(m).x(k) *= temp
                imx.x(m).x(k) *= temp
            Next

            For k = 0 To imx.x.Length - 1 Step 1
                If m <> k Then
                    temp = mxbuf.x(k).x(m)
                    For i = 0 To imx.x.Length - 1 Step 1
                        mxbuf.x(k).x(i) -= mxbuf.x(m).x(i) * temp
                        imx.x(k).x(i) -= imx.x(m).x(i) * temp
                    Next
                End If
            Next
        Next

        Return imx
    End Function
#End Region
#Region "===== 行列式の値を求める ====="
    ''' <summary>
    ''' Passes the function's own return variable to LUDMat as dt. If LUDMat fails, that variable
    ''' keeps its default of 0.
    ''' </summary>
    Public Function DeterminMat() As Double
        Dim ma As New Matrix(Me.x.Length, Me.x.Length)
        Dim mb As New Matrix(Me.x.Length, Me.x.Length)
        Me.LUDMat(ma, mb, DeterminMat)
        Return DeterminMat
    End Function
#End Region
#Region "===== ヤコビ法による固有値と固有ベクトルを求める ====="
    ' x の絶対値を求める関数
    Public Function fabs(ByVal x As Double) As Double
        ' Returns the absolute value by flipping the sign of negatives.
        Dim temp As Double = x
        If temp < 0 Then temp *= -1.0
        Return temp
    End Function
    ' コーディングは C 言語のテキストから引用した。
    Public Function Jacobi(ByVal n As Integer, ByVal ct As Integer, ByVal eps As Double, ByRef A As Matrix, ByRef A1 As Matrix, ByRef A2 As Matrix, ByRef X1 As Matrix, ByRef X2 As Matrix) As Integer
        ' Copies A's n×n block into A1 and starts X1 as identity. Each pass finds the largest
        ' off-diagonal |A1(p,q)|, with the first one found in row-major order winning ties. A pass
        ' stops with check = 0 once that value is below eps; otherwise it rotates. After ct
        ' rotations without convergence, 1 is returned, and ct ≤ 0 returns 1 at once. A2 and X2
        ' are scratch space, separate from A1 and X1.
        Dim sum, alpha, beta, s, c As Double
        Dim i, j As Integer
        Dim count As Integer = 0                     ' 回転反復数
        Dim check As Integer = 1                           ' rtn 値

        ' X1 を単位行列にする
        Dim ix, jx, p, q As Integer
        p = 0 : q = 0
        For ix = 0 To n - 1 Step 1
            For jx = 0 To n - 1 Step 1
                A1.x(ix).x(jx) = A.x(ix).x(jx)
                X1.x(ix).x(jx) = 0
            Next
            X1.x(ix).x(ix) = 1
        Next

        ' 非対角要素が eps より小さくなるまで、ヤコビ回転を繰り返す
        Do While check > 0 And count < ct

            ' 非対角要素の絶対値の最大値を求める
            sum = 0
            For ix = 0 To n - 1 Step 1
                For jx = 0 To n - 1 Step 1
                    If jx <> ix Then
                        If fabs(A1.x(ix).x(jx)) > sum Then
                            sum = fabs(A1.x(ix).x(jx))
                            p = ix : q = jx
                        End If
                    End If
                Next
            Next

            ' 絶対値の最大値が eps より小さければ（収束したならば）、ヤコビ回転を止める
            If sum < eps Then
                check = 0
            Else
                ' ０でなければ、j 回目のヤコビ回転を行う Givens 回転
                beta = -A1.x(p).x(q)
                ' Sets alpha = (A1(p,p) - A1(q,q))/2 and beta = -A1(p,q). The variable sum is
                ' reused as |alpha|/sqrt(alpha²+beta²), and c takes its sign from alpha·beta.
                ' Example: A1 = [[2,1],[1,2]] gives alpha = 0 and c = s = √0.5, rotating the
                ' diagonal to 1 and 3.
                alpha = 0.5 * (A1.x(p).x(p) - A1.x(q).x(q))
                sum = fabs(alpha) / Math.Sqrt(beta * beta + alpha * alpha)
                c = Math.Sqrt(0.5 * (1.0 - sum))
                If beta * alpha < 0 Then
                    c = -c   ' 必ずしも c < 0 としない
                End If
                s = Math.Sqrt(1.0 - c * c)

                ' 行列 A の更新
                For i = 0 To n - 1 Step 1
                    If i = p Then
                        For j = 0 To n - 1 Step 1
                            If j = p Then
                                A2.x(p).x(p) = A1.x(p).x(p) * s * s + A1.x(q).x(q) * c * c - 2.0 * A1.x(p).x(q) * c * s
                            ElseIf j = q Then
                                A2.x(p).x(q) = 0.0
                            Else
                                A2.x(p).x(j) = A1.x(p).x(j) * s - A1.x(q).x(j) * c
                            End If
                        Next
                    ElseIf i = q Then
                        For j = 0 To n - 1 Step 1
                            If j = q Then
                                A2.x(q).x(q) = A1.x(p).x(p) * c * c + A1.x(q).x(q) * s * s + 2.0 * A1.x(p).x(q) * c * s
                            ElseIf j = p Then
                                A2.x(q).x(p) = 0.0
                            Else
                                A2.x(q).x(j) = A1.x(q).x(j) * s + A1.x(p).x(j) * c
                            End If
                        Next
                    Else
                        For j = 0 To n - 1 Step 1
                            If j = p Then
                                A2.x(i).x(p) = A1.x(i).x(p) * s - A1.x(i).x(q) * c
                            ElseIf j = q Then
                                A2.x(i).x(q) = A1.x(i).x(q) * s + A1.x(i).x(p) * c
                            Else
                                A2.x(i).x(j) = A1.x(i).x(j)
                            End If
                        Next
                    End If
                Next

                ' 行列 X の更新(固有ベクトルの計算）
                For i = 0 To n - 1 Step 1
                    For j = 0 To n - 1 Step 1
                        If j = p Then
                            X2.x(i).x(p) = X1.x(i).x(p) * s - X1.x(i).x(q) * c
                        ElseIf j = q Then
                            X2.x(i).x(q) = X1.x(i).x(q) * s + X1.x(i).x(p) * c
                        Else
                            X2.x(i).x(j) = X1.x(i).x(j)
                        End If
                    Next
                Next

                count = count + 1

                ' 次のヤコビ回転の準備
                For i = 0 To n - 1 Step 1
                    For j = 0 To n - 1 Step 1
                        A1.x(i).x(j) = A2.x(i).x(j)
                        X1.x(i).x(j) = X2.x(i).x(j)
                    Next
                Next
            End If

        Loop

        Return check
    End Function
    ' 行列の固有値と固有ベクトルを求める関数 eigenvec
    Public Function EigenVec(ByVal ct As Integer, ByVal eps As Double, ByRef A As Matrix, ByRef det As Vector, eigen As Matrix) As Integer
        Dim rtn As Integer    ' 戻り値が手掛かり
        ' A mismatch returns 1 without running Jacobi: A must be square, det must have A's row
        ' count, and eigen must be square of that size. On success det receives A1's diagonal and
        ' eigen receives X1. A nonzero Jacobi result leaves both untouched. eigen is passed ByVal,
        ' but its elements are written through the shared reference.
        If A.x.Length <> A.x(0).x.Length Then
            rtn = 1
        Else : If A.x.Length <> det.x.Length Then
                rtn = 1
            Else : If A.x.Length <> eigen.x.Length Or eigen.x.Length <> eigen.x(0).x.Length Then
                    rtn = 1
                Else
                    ' y = x^t mxa x^-1
                    Dim Y, im, X1, X2 As New Matrix(A.x.Length)
                    Dim n As Integer = A.x.Length                        ' 行列の次数
                    rtn = Jacobi(n, ct, eps, A, Y, im, X1, X2)
                    If rtn = 0 Then
                        Dim i, j As Integer
                        For i = 0 To n - 1 Step 1                ' 固有値の参照
                            det.x(i) = Y.x(i).x(i)
                        Next
                        For i = 0 To n - 1 Step 1                ' 固有ベクトルの参照
                            For j = 0 To n - 1 Step 1
                                eigen.x(i).x(j) = X1.x(i).x(j)
                            Next
                        Next
                    End If                               ' rtn=0 の時 det に固有値を eigen に固有ベクトルを
                End If
            End If
        End If
        Return rtn
    End Function
    ' 行列を対角化する関数
    Public Function DiagonalMat(ByVal ct As Integer, ByVal eps As Double) As Matrix
        ' Returns a copy of EigenVec's eigenvector matrix, or a fresh square matrix when EigenVec
        ' returns nonzero.
        Dim det As New Vector(Me.x.Length)
        Dim eigen As New Matrix(Me.x.Length)
        Dim rtn As Integer = EigenVec(ct, eps, Me, det, eigen)    ' 戻り値が手掛かり
        Dim dmx As Matrix
        If rtn <> 0 Then
            dmx = New Matrix(Me.x.Length)
        Else : dmx = New Matrix(Me.x.Length)
            Dim m, n, i As Integer
            With dmx
                m = Me.x.Length
                For n = 0 To m - 1 Step 1
                    For i = 0 To m - 1 Step 1
                        .x(n).x(i) = eigen.x(n).x(i)
                    Next
                Next
            End With
        End If
        Return dmx
    End Function
    Public Function DiagonalMat() As Matrix
        ' Default limits: 1000 rotations and eps = 1e-10.
        Return DiagonalMat(1000, 0.0000000001)
    End Function
    ' 行列の対角要素を求める関数
    Public Function Diagonal(ByVal ct As Integer, ByVal eps As Double) As Matrix
        ' Places the eigenvalues on the diagonal of a fresh matrix; the off-diagonal entries come
        ' straight from New Matrix.
        Dim det As New Vector(Me.x.Length)
        Dim eigen As New Matrix(Me.x.Length)
        Dim rtn As Integer = EigenVec(ct, eps, Me, det, eigen)    ' 戻り値が手掛かり
        Dim dmx As Matrix
        If rtn <> 0 Then
            dmx = New Matrix(Me.x.Length)
        Else : dmx = New Matrix(Me.x.Length)
            Dim m, n As Integer
            With dmx
                m = Me.x.Length
                For n = 0 To m - 1 Step 1
                    .x(n).x(n) = det.x(n)
                Next
            End With
        End If
        Return dmx
    End Function
    Public Function Diagonal() As Matrix
        Return Diagonal(1000, 0.0000000001)
    End Function
#End Region
#Region "===== 任意の軸に対する回転行列 ====="
    ' 3 or 4 次元を前提としているので、任意の次元に対しては機能しない！
    Public Function RotAxisMat(ByVal axis As Vector, ByVal theta As Double) As Matrix
        ' And binds tighter than Or, so the test accepts 3×3 or 4×4 with a matching axis length.
        ' The result depends only on this matrix's size, theta (radians, per Math.Cos) and the
        ' axis. Example: axis (0,0,1) with theta = π/2 gives rows [0,-1,0], [1,0,0], [0,0,1].
        If Me.x.Length = 3 And Me.x(0).x.Length = 3 And Me.x.Length = axis.x.Length _
        Or Me.x.Length = 4 And Me.x(0).x.Length = 4 And Me.x.Length = axis.x.Length Then
            Dim ax As New Vector(3)
            Dim rm As New Matrix(3)
            If Me.x.Length = 3 Then
                ax = CType(axis.Clone(), Vector)
                rm = CType(Me.Clone(), Matrix)
            Else
                ax = axis.ToNormal()
            End If
            ' Divides by ax.Abs() so the formula below receives a unit axis.
            ax /= ax.Abs()
            Dim c As Double = Math.Cos(theta), s As Double = Math.Sin(theta)
            Dim rmx As New Matrix(3)
            rmx.x(0).x(0) = c + ax.x(0) * ax.x(0) * (1 - c)
            rmx.x(0).x(1) = ax.x(0) * ax.x(1) * (1 - c) - ax.x(2) * s
            rmx.x(0).x(2) = ax.x(0) * ax.x(2) * (1 - c) + ax.x(1) * s
            rmx.x(1).x(0) = ax.x(1) * ax.x(0) * (1 - c) + ax.x(2) * s
            rmx.x(1).x(1) = c + ax.x(1) * ax.x(1) * (1 - c)
            rmx.x(1).x(2) = ax.x(1) * ax.x(2) * (1 - c) - ax.x(0) * s
            rmx.x(2).x(0) = ax.x(2) * ax.x(0) * (1 - c) - ax.x(1) * s
            rmx.x(2).x(1) = ax.x(2) * ax.x(1) * (1 - c) + ax.x(0) * s
            rmx.x(2).x(2) = c + ax.x(2) * ax.x(2) * (1 - c)
            If Me.x.Length = 3 Then
                Return rmx
            Else
                ' Index 0 is the homogeneous slot. Row 0 becomes the unit vector for index 0, and
                ' each rotation row goes into rows 1..3 through ToHomo with its element 0 cleared and
                ' its homogeneous flag dropped, so products do not divide by that 0.
                Dim tmx As New Matrix(4)
                Dim m As Integer = 0
                tmx.x(m) = tmx.x(m).UnitVec(m)
                For m = 0 To 2 Step 1
                    tmx.x(m + 1) = rmx.x(m).ToHomo()
                    tmx.x(m + 1).x(0) = 0
                    tmx.x(m + 1).bHomo = False
                Next
                Return tmx
            End If
        Else
            Return New Matrix(Me.x.Length)
        End If
    End Function
#End Region
#Region "===== 同次座標化 ====="
    ' comment  m行n列の行列を与え、 x.0.0 の値が０でなければ、
    '          x.0.0 の値を縮尺率としたときの同次座標化行列を求める。
    '          x.0.0 の値が０の場合には単位行列を返す。
    '
    '          この行列に対して同次座標化を行う。
    Public Function Homogeneous() As Matrix
        Dim m As Integer = 0
        Dim n As Integer = 0
        Dim hmx As New Matrix(Me.x.Length)
        hmx = hmx.UnitMat()
        If Me.x(0).x(0) = 0 Then   ' x.0.0=0 ならば単位行列を返す
            Return hmx
        Else
            ' Example: with (0,0) = 2, the row [4,2,0,0] becomes [2,1,0,0]. The result is square
            ' in the row count, so row 0 of this matrix must not be longer than that count.
            For m = 1 To Me.x.Length - 1 Step 1
                For n = 0 To Me.x(0).x.Length - 1 Step 1
                    hmx.x(m).x(n) = Me.x(m).x(n) / Me.x(0).x(0)
                Next
            Next
            Return hmx
        End If
    End Function
#End Region
#Region "===== Pos ====="
    ' 格子点の位置座標を返す関数
    Public Function Pos() As Vector
        ' Multiplies this matrix by a 4-length vector flagged homogeneous and set by ZeroVec().
        ' The Matrix * Vector operator therefore flags the result bHomo, and this matrix must have
        ' 4 rows.
        Dim vx As New Vector(4, True)
        Dim p As Vector
        vx = vx.ZeroVec()
        p = Me * vx
        Return p
    End Function
#End Region
#Region "===== クォータニオン ====="
    Public Function Quaternion() As Quaternion
        Dim q As Quaternion = New Quaternion()
        ' Works on a homogenised clone, so this matrix is not changed.
        Dim mx As Matrix = CType(Clone(), Matrix)

        mx = mx.Homogeneous()

        Dim s As Double
        ' The trace runs over the rotation block in indices 1..3 plus (0,0). When it is at least
        ' 1, component 0 comes from its square root. Example: for a 4×4 identity, qKai = 4, s =
        ' 0.25 and q = (1,0,0,0).
        Dim qKai As Double = mx.x(1).x(1) + mx.x(2).x(2) + mx.x(3).x(3) + mx.x(0).x(0)

        If (1.0 <= qKai) Then
            s = 0.5 / Math.Sqrt(qKai)

            q.q.x(0) = 0.25 / s
            q.q.x(1) = (mx.x(2).x(3) - mx.x(3).x(2)) * s
            q.q.x(2) = (mx.x(3).x(1) - mx.x(1).x(3)) * s
            q.q.x(3) = (mx.x(1).x(2) - mx.x(2).x(1)) * s
        Else : Dim siki, fourSiki As Double

            ' Otherwise the largest of the diagonal entries (1,1), (2,2) and (3,3) decides which
            ' component comes directly from a square root. That choice keeps the root's argument
            ' as large as possible, and the other components are derived from it.
            If (mx.x(3).x(3) < mx.x(2).x(2)) Then
                siki = mx.x(2).x(2)
            Else
                siki = mx.x(3).x(3)

            End If

            If siki < mx.x(1).x(1) Then

                s = Math.Sqrt(mx.x(1).x(1) - (mx.x(2).x(2) + mx.x(3).x(3)) + mx.x(0).x(0))
                fourSiki = s * 0.5
                s = 0.5 / s
                q.q.x(0) = (mx.x(2).x(3) - mx.x(3).x(2)) * s
                q.q.x(1) = fourSiki
                q.q.x(2) = (mx.x(1).x(2) + mx.x(2).x(1)) * s
                q.q.x(3) = (mx.x(3).x(1) + mx.x(1).x(3)) * s
            Else
                If (siki = mx.x(2).x(2)) Then
                    s = Math.Sqrt(mx.x(2).x(2) - (mx.x(3).x(3) + mx.x(1).x(1)) + mx.x(0).x(0))
                    fourSiki = s * 0.5
                    s = 0.5 / s
                    q.q.x(0) = (mx.x(3).x(1) - mx.x(1).x(3)) * s
                    q.q.x(1) = (mx.x(1).x(2) + mx.x(2).x(1)) * s
                    q.q.x(2) = fourSiki
                    q.q.x(3) = (mx.x(2).x(3) + mx.x(3).x(2)) * s
                Else
                    s = Math.Sqrt(mx.x(3).x(3) - (mx.x(1).x(1) + mx.x(2).x(2)) + mx.x(0).x(0))
                    fourSiki = (s * 0.5)
                    s = 0.5 / s
                    q.q.x(0) = (mx.x(1).x(2) - mx.x(2).x(1)) * s
                    q.q.x(1) = (mx.x(3).x(1) + mx.x(1).x(3)) * s
                    q.q.x(2) = (mx.x(2).x(3) + mx.x(3).x(2)) * s
                    q.q.x(3) = fourSiki
                End If
            End If

        End If

        Return q
    End Function

#End Region

#Region "===== 回転のための新しい関数の追加 ====="
    Public Function NormalRotMat() As Matrix
        Dim i As Integer
        Dim tn As Double

        Dim nrmx As New Matrix(Me.x.Length)
        ' The Homogeneous() result replaces the matrix allocated on the line above.
        nrmx = Homogeneous()  ' 同次化

        ' Element 0 of each row is set aside during NormalVec, so only indices 1 onward are
        ' normalised, and is then restored.
        For i = 1 To Me.x.Length - 1 Step 1
            tn = nrmx.x(i).x(0)
            nrmx.x(i).x(0) = 0
            nrmx.x(i) = nrmx.x(i).NormalVec()
            nrmx.x(i).x(0) = tn
        Next

        Return nrmx
    End Function
#End Region
End Class
