''' <summary>
''' The public math classes, called as a program that references BrariNix.exe calls them.
''' </summary>
Public Class MathTests

    Private Shared Function V(ParamArray x() As Double) As Vector
        Return New Vector(x)
    End Function

    Private Shared Function M(ParamArray rows()() As Double) As Matrix
        Return New Matrix(rows.Select(Function(r) New Vector(r)).ToArray())
    End Function

    Private Shared Sub AssertVec(expected As Vector, actual As Vector)
        Assert.Equal(expected.x.Length, actual.x.Length)
        For i = 0 To expected.x.Length - 1
            Assert.Equal(expected.x(i), actual.x(i), 0.000001)
        Next
    End Sub

    Private Shared Sub AssertMat(expected As Matrix, actual As Matrix)
        Assert.Equal(expected.x.Length, actual.x.Length)
        For i = 0 To expected.x.Length - 1
            AssertVec(expected.x(i), actual.x(i))
        Next
    End Sub

    Private Shared Sub AssertQ(expected As Quaternion, actual As Quaternion)
        AssertVec(expected.q, actual.q)
    End Sub

    <Fact>
    Sub VectorGeometry()
        Dim a = V(1, 0, 0)
        Dim b = V(0, 1, 0)
        AssertVec(V(1, 1, 0), a + b)
        AssertVec(V(2, 0, 0), a * 2)
        Assert.Equal(0.0, a * b)
        AssertVec(V(0, 0, 1), a.Cross(b))
        Assert.Equal(Math.PI / 2, a.Theta(b), 0.000001)
        Assert.Equal(-Math.PI / 2, V(0, 1).Theta(V(1, 0)), 0.000001)
        ' Rounding takes the cosine of these just past 1 and -1.
        Assert.Equal(0.0, V(1, 1, 1).Theta(V(2, 2, 2)))
        Assert.False(V(1, 1, 1).ThetaN(V(-1, -1, -1)))
        AssertVec(V(3, 0), V(3, 4).ProjectAxis(V(1, 0)))
        AssertVec(V(0, 1), V(1, 0).Rot(Math.PI / 2))
        AssertVec(V(0, 1, 0), a.RotAxis(V(0, 0, 1), Math.PI / 2))
        AssertVec(V(1, 0, 1, 0), a.ToHomo().RotAxis(V(0, 0, 1).ToHomo(), Math.PI / 2))
        Assert.Equal(4.0, a.DistanceDotLine(V(3, 4), V(0, 0), V(1, 0)), 0.000001)
        Dim p As Vector = Nothing, q As Vector = Nothing
        Assert.Equal(1.0, a.DistancePointLineLine(p, q, V(0, 0, 0), V(1, 0, 0), V(0, 1, 1), V(0, 1, 2)), 0.000001)
        AssertVec(V(0, 1, 0), q)
        ' Parallel lines whose unit directions give a squared dot a rounding step off 1.
        Assert.Equal(Math.Sqrt(0.5), a.DistancePointLineLine(p, q, V(0, 0, 0), V(1, 1, 0), V(0, 1, 0), V(1, 2, 0)), 0.000001)
        Dim h = V(4, 5, 6).ToHomo()
        Assert.True(h.bHomo)
        AssertVec(V(1, 4, 5, 6), h)
        AssertVec(V(2, 3, 4), V(2, 4, 6, 8).ToNormal())
        AssertVec(V(1, 8, 10, 12), h + h)
    End Sub

    <Fact>
    Sub MatrixAlgebra()
        Dim a = M({2, 1}, {1, 3})
        AssertMat(M({3, 1}, {1, 4}), a + a.UnitMat())
        AssertMat(M({5, 5}, {5, 10}), a * a)
        AssertMat(M({1, 3}, {2, 4}), M({1, 2}, {3, 4}).TransposedMat())
        Dim l As New Matrix(2), u As New Matrix(2), dt As Double
        Dim inverse = M({0.6, -0.2}, {-0.2, 0.4})
        AssertMat(inverse, a.LUDMat(l, u, dt))
        Assert.Equal(5.0, dt, 0.000001)
        AssertMat(a, l * u)
        AssertMat(inverse, a.InverseMat(dt))
        AssertMat(M({0.25}), M({4}).InverseMat(dt))
        Assert.Equal(5.0, a.DeterminMat(), 0.000001)
        ' A row swap flips the sign of the determinant.
        Assert.Equal(-1.0, M({0, 1}, {1, 0}).DeterminMat(), 0.000001)
        ' 2x + y = 3, x + 3y = 5.
        Dim eq = M({2, 1, 3}, {1, 3, 5})
        AssertMat(M({1, 0, 0.8}, {0, 1, 1.4}), eq.SimEQ(2, 3, dt))
        Assert.Equal(5.0, dt, 0.000001)
    End Sub

    <Fact>
    Sub EigenvaluesAndEigenvectorsByJacobi()
        Dim a = M({2, 1}, {1, 2})
        Dim values As New Vector(2), vectors As New Matrix(2)
        Assert.Equal(0, a.EigenVec(1000, 0.0000000001, a, values, vectors))
        AssertVec(V(1, 3), values)
        For k = 0 To 1
            ' Column k is the eigenvector of value k.
            Dim e = V(vectors.x(0).x(k), vectors.x(1).x(k))
            Assert.Equal(1.0, e.Abs(), 0.000001)
            AssertVec(e * values.x(k), a * e)
        Next
        AssertMat(M({1, 0}, {0, 3}), a.Diagonal())
        AssertMat(vectors, a.DiagonalMat())
    End Sub

    <Fact>
    Sub Rotations()
        AssertVec(V(0, 1, 0), New Matrix(3).RotAxisMat(V(0, 0, 1), Math.PI / 2) * V(1, 0, 0))
        Dim i As New Quaternion(0, 1, 0, 0), j As New Quaternion(0, 0, 1, 0)
        AssertQ(New Quaternion(0, 0, 0, 1), i * j)
        AssertQ(New Quaternion(0, 0, 0, -1), j * i)
        ' A quarter turn about the homogeneous z axis.
        Dim q = New Quaternion().RotAxis(V(0, 0, 1).ToHomo(), Math.PI / 2)
        AssertQ(New Quaternion(Math.Sqrt(0.5), 0, 0, Math.Sqrt(0.5)), q)
        AssertVec(V(1, 0, 1, 0), q.Rot() * V(1, 1, 0, 0))
        AssertQ(New Quaternion(1, 0, 0, 0), q * q.Inverse())
        AssertQ(New Quaternion(Math.Cos(Math.PI / 8), 0, 0, Math.Sin(Math.PI / 8)), New Quaternion(1, 0, 0, 0).Slerp(q, 0.5))
        ' Matrix.Quaternion reads the matrix as acting on row vectors: the conjugate comes back.
        AssertQ(q.Conjugation(), q.Rot().Quaternion())
    End Sub

    <Fact>
    Sub Sphere4DRoundTrip()
        Dim point = New Quaternion(0, 1, 0, 0).Sphere4D()
        AssertVec(V(Math.Sqrt(0.5), Math.Sqrt(0.5), 0, 0), point)
        AssertQ(New Quaternion(0, 1, 0, 0), point.Sphere4D())
    End Sub

    <Fact>
    Sub SlerpOfEqualAndOfOppositeSignQuaternions()
        Dim q = New Quaternion().RotAxis(V(0, 0, 1).ToHomo(), Math.PI / 2)
        AssertQ(q, q.Slerp(q, 0.3))
        ' This turn's squared length rounds to just over 1.
        Dim r = New Quaternion().RotAxis(V(0, 0, 1).ToHomo(), 2.1)
        AssertQ(r, r.Slerp(r, 0.3))
        ' The negated 120 degree turn is the same rotation: the blend takes the shorter arc.
        Dim turn = New Quaternion().RotAxis(V(0, 0, 1).ToHomo(), 2 * Math.PI / 3) * -1.0
        AssertQ(New Quaternion(Math.Sqrt(0.75), 0, 0, 0.5), New Quaternion(1, 0, 0, 0).Slerp(turn, 0.5))
    End Sub

    <Fact>
    Sub RotAxisMat4x4TurnsHomogeneousPoints()
        AssertVec(V(1, -2, 1, 3), New Matrix(4).RotAxisMat(V(0, 0, 1).ToHomo(), Math.PI / 2) * V(1, 1, 2, 3))
    End Sub

    <Fact>
    Sub SingularOrMismatchedInputsGiveZeros()
        Dim singular = M({0, 1}, {0, 2})
        Dim zero As New Matrix(2)
        Dim l As New Matrix(2), u As New Matrix(2), dt As Double = 7
        AssertMat(zero, singular.LUDMat(l, u, dt))
        ' Here only the last pivot comes out zero.
        AssertMat(zero, M({1, 2}, {2, 4}).LUDMat(l, u, dt))
        Assert.Equal(7.0, dt)
        AssertMat(zero, singular.InverseMat(dt))
        Assert.Equal(0.0, dt)
        dt = 7
        M({1, 2, 3}, {2, 4, 6}).SimEQ(2, 3, dt)
        Assert.Equal(0.0, dt)
        AssertVec(V(0, 0), V(1, 2) + V(1, 2, 3))
        Dim notSquare = M({1, 2, 3}, {4, 5, 6})
        Assert.Equal(1, notSquare.EigenVec(1000, 0.0000000001, notSquare, New Vector(2), New Matrix(2)))
    End Sub

    <Fact>
    Sub EqualsIsFalseForOtherShapesAndTypes()
        Dim a = M({1, 2}, {3, 4})
        Assert.True(a.Equals(M({1, 2}, {3, 4})))
        Assert.False(a.Equals(M({1, 2})))
        Assert.False(a.Equals(Nothing))
        Assert.False(a.Equals(V(1, 2)))
        Assert.False(V(1, 2).Equals(V(1)))
        Assert.False(V(1, 2).Equals(Nothing))
        Assert.False(V(1, 2).Equals("1, 2"))
        Assert.False(New Quaternion().Equals(Nothing))
    End Sub

End Class
