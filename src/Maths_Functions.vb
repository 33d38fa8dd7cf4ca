Module Maths_Functions

    ''' <summary>
    ''' The tolerance is relative to f2: f1 passes within f2 +/- |f2| * 0.00001. For f2 = 100 or -100,
    ''' any f1 from 99.999 to 100.001 or -100.001 to -99.999 passes. For f2 = 0, only exactly 0 passes.
    ''' </summary>
    Public Function Maths_Functions_CheckFloatingPointNearlyEqual(ByVal f1 As Single, ByVal f2 As Single) As Boolean
        Const MAX_FRACT_DIFF As Double = 0.00001

        Maths_Functions_CheckFloatingPointNearlyEqual = False
        If f1 <= f2 + Math.Abs(f2) * MAX_FRACT_DIFF Then
            If f1 >= f2 - Math.Abs(f2) * MAX_FRACT_DIFF Then
                Maths_Functions_CheckFloatingPointNearlyEqual = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Same rule as the Single version.
    ''' </summary>
    Public Function Maths_Functions_CheckFloatingPointNearlyEqual(ByVal f1 As Double, ByVal f2 As Double) As Boolean
        Const MAX_FRACT_DIFF As Double = 0.00001

        Maths_Functions_CheckFloatingPointNearlyEqual = False
        If f1 <= f2 + Math.Abs(f2) * MAX_FRACT_DIFF Then
            If f1 >= f2 - Math.Abs(f2) * MAX_FRACT_DIFF Then
                Maths_Functions_CheckFloatingPointNearlyEqual = True
            End If
        End If
    End Function

End Module
