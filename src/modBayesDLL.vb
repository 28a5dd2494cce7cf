Option Compare Text
Imports Microsoft.VisualBasic

Namespace ClassLibrary1
Public Module modBayesDLL
    ''' <summary>
    ''' Array parameters are declared ByRef As Single, so callers pass the first element of an
    ''' array. The native routine receives that element's address and reads the following elements
    ''' from it.
    ''' </summary>
    Public Declare Function NRselect Lib "bayes.dll" (ByVal k As Integer, ByVal N As Integer, ByRef arr As Single) As Single
    Public Declare Function median Lib "bayes.dll" (ByVal skip As Integer, ByVal N As Integer, ByRef arr As Single) As Single
    Public Declare Function pinterval Lib "bayes.dll" (ByVal skip As Integer, ByVal P As Double, ByVal N As Integer, ByRef X As Single, ByRef x1 As Single, ByRef x2 As Single) As Integer
    Public Declare Function Autocorrelation Lib "bayes.dll" (ByVal NCases As Integer, ByVal NLags As Integer, ByVal Step_Renamed As Integer, ByRef X As Single, ByRef R As Double) As Integer
    Public Declare Function SampleMomentsFromArray Lib "bayes.dll" (ByVal NCases As Integer, ByVal NVariables As Integer, ByRef X As Single, ByRef Covariances As Double, ByRef Means As Double) As Integer
    Public Declare Function BatchMeans Lib "bayes.dll" (ByVal variableNumber As Integer, ByVal nCases As Integer, ByVal nVariables As Integer, ByRef x As Single, ByVal nBatches As Integer) As Double
    Public Declare Function UnivariateStatistics Lib "bayes.dll" (ByVal VariableNumberB1 As Integer, ByVal nCases As Integer, ByVal nVariables As Integer, ByRef rawData As Single, ByRef mean As Double, ByRef standardDeviation As Double, ByRef moments3 As Double, ByRef moments4 As Double, ByRef xMin As Double, ByRef xMax As Double, ByRef firstMean As Double, ByRef middleMean As Double, ByRef lastMean As Double) As Integer
    Public Declare Function DensityEstimate Lib "bayes.dll" ( _
        ByVal VariableNumber As Integer, _
        ByVal NCases As Integer, _
        ByVal NVariables As Integer, _
        ByRef RawData As Single, _
        ByVal XMin As Double, _
        ByVal XMax As Double, _
        ByVal NPoints As Integer, _
        ByRef Density As Double _
    ) As Integer
    Public Declare Function KernelDensityEstimate Lib "bayes.dll"  _
         ( _
        ByVal VariableNumber As Integer, _
        ByVal NCases As Integer, _
        ByVal NVariables As Integer, _
        ByRef RawData As Single, _
        ByRef X As Double, _
        ByVal NPoints As Integer, _
        ByRef Density As Double, _
        ByVal KernelSigma As Double _
    ) As Integer
    Public Declare Function test Lib "bayes.dll" (ByVal x As Double) As Integer

    '1* R o u t i n e   t h a t   r e t u r n s   v a r i o u s   s t a t i s t
    '  *      i c s   c o n c e r n i n g   a     v a r i a b l e .
    Public Sub CredibleInterval(ByVal variableNumberB1 As Integer, ByVal firstCaseB0 As Integer, ByVal lastCaseB0 As Integer, ByVal x(,) As Single, ByVal confidenceLevel As Double, ByRef lowerBound As Double, ByRef upperBound As Double, ByRef median As Double)
        Dim nCases As Integer
        Dim sortedValues As Single()
        Dim P As Double

        'get size of array
        nCases = lastCaseB0 - firstCaseB0 + 1

        'extract array and sort
        sortedValues = ExtractArrayAndSort(variableNumberB1, firstCaseB0, lastCaseB0, x)

        ' Example: a confidenceLevel of 0.95 gives P = 0.025, so the bounds are the 0.025 and
        ' 0.975 quantiles.
        P = (1.0 - confidenceLevel) / 2.0  'tail probability
        median = XFromProportion(nCases, sortedValues, 0.5)
        lowerBound = XFromProportion(nCases, sortedValues, P)
        upperBound = XFromProportion(nCases, sortedValues, 1 - P)
    End Sub

    Private Function ExtractArrayAndSort(ByVal variableNumberB1 As Integer, ByVal firstCaseB0 As Integer, ByVal lastCaseB0 As Integer, ByVal x(,) As Single) As Single()
        'Extract an array of cases from the sample for a particular variable
        Dim i As Integer
        Dim nCases As Integer
        ' The bound is an upper index, so the array holds nCases elements. Sorting this copy
        ' leaves x unchanged.
        Dim values(lastCaseB0 - firstCaseB0) As Single

        nCases = lastCaseB0 - firstCaseB0 + 1
        For i = 0 To nCases - 1
            values(i) = x(firstCaseB0 + i, variableNumberB1 - 1)
        Next
        System.Array.Sort(values)
        ExtractArrayAndSort = values  'return value
    End Function

    ''' <summary>
    ''' Uses the plotting position (i + 0.5) / n for x(i). n must be at least 1, and x must hold n
    ''' values in ascending order.
    ''' </summary>
    Public Function XFromProportion(ByVal n As Integer, ByVal x() As Single, ByVal p As Double) As Double
        'Returns the quantile corresponding to the proportion p
        'Assume x is sorted ascending and has elements x(0), x(1), ..., x(n-1).
        Dim i As Integer
        Dim ui As Double
        Dim uPlus1 As Double

        'first check for tail values
        If p <= 1.0 / (2 * n) Then
            XFromProportion = x(0)
            Exit Function
        ElseIf p >= 1.0 - 1.0 / (2 * n) Then
            XFromProportion = x(n - 1)
            Exit Function
        End If

        'otherwise, use interpolation
        i = Fix((2 * n * p - 1) / 2)
        ui = CDbl(2 * i + 1) / CDbl(2 * n)
        uPlus1 = CDbl(2 * i + 3) / CDbl(2 * n)
        XFromProportion = x(i) + (x(i + 1) - x(i)) * ((p - ui) / (uPlus1 - ui))
    End Function
End Module
End Namespace
