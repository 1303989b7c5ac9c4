' Working replacement, not the real FitUtilityNET: BuildModel fits a caller's model to data by
' Levenberg-Marquardt, handing the work on to MathNet.Numerics (LevenbergMarquardtMinimizer over
' ObjectiveFunction.NonlinearModel, derivatives by finite differences).

''' <summary>Fills Y (already as long as X) from X with the coefficients Coefs.</summary>
Public Delegate Sub ModelFunction(ByRef X() As Double, ByRef Y() As Double, ByRef Coefs() As Double)

Public Class Application
    ''' <summary>Least-squares fit of Model to the points (X, Y). Coefs: the initial guess in, the fitted
    ''' coefficients out. Jacobian is not used (the only caller passes Nothing). Returns the exit condition
    ''' (MathNet.Numerics.Optimization.ExitCondition as Integer).</summary>
    Public Function BuildModel(ByVal Model As ModelFunction, ByVal Jacobian As Object, ByRef X() As Double,
                               ByRef Y() As Double, ByRef Coefs() As Double) As Integer
        Dim V = MathNet.Numerics.LinearAlgebra.Vector(Of Double).Build
        Dim f = Function(p As MathNet.Numerics.LinearAlgebra.Vector(Of Double), xv As MathNet.Numerics.LinearAlgebra.Vector(Of Double))
                    Dim xs = xv.ToArray(), ys(xs.Length - 1) As Double, c = p.ToArray()
                    Model(xs, ys, c)
                    Return V.DenseOfArray(ys)
                End Function
        Dim obj = MathNet.Numerics.Optimization.ObjectiveFunction.NonlinearModel(f, V.DenseOfArray(X), V.DenseOfArray(Y))
        Dim r = New MathNet.Numerics.Optimization.LevenbergMarquardtMinimizer().FindMinimum(obj, V.DenseOfArray(Coefs))
        Coefs = r.MinimizingPoint.ToArray()
        Return CInt(r.ReasonForExit)
    End Function
End Class
