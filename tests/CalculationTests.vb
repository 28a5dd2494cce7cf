''' <summary>
''' Checks the library's calculations and small helpers against values worked out by hand: gamma and
''' chi-square figures, an interval read from sorted samples, path splitting, list view sorting, the
''' shown version, saved error text, white-space cleanup and three collection classes. Each test
''' calls shared methods or new objects directly.
''' </summary>
Public Class CalculationTests

    <Fact>
    Public Sub ChiSquareAndLogGammaGiveKnownValues()
        ' LogGamma(n) is ln((n-1)!) for whole n, so 5 gives ln 24 and 20 gives ln of 19!; for 2.5
        ' it is ln(1.5 × 0.5 × √π) ≈ 0.28468. The last argument is the number of decimal places
        ' compared.
        Assert.Equal(Math.Log(24), MathLib.LogGamma(5), 6)
        Assert.Equal(0.28468287, MathLib.LogGamma(2.5), 6)
        Assert.Equal(39.33988419, MathLib.LogGamma(20), 6)
        ' ChiSquare gives the upper-tail probability: 3.8415 leaves 5% above it with one degree of
        ' freedom, and at 0 the whole distribution lies above, giving 1.
        Assert.Equal(0.05, MathLib.ChiSquare(3.841458820694124, 1), 6)
        Assert.Equal(0.000016944744, MathLib.ChiSquare(40, 10), 9)
        Assert.Equal(1.0, MathLib.ChiSquare(0, 3))
    End Sub

    <Fact>
    Public Sub CredibleIntervalInterpolatesBetweenSortedCases()
        ' Column 1 holds 5, 1, 4, 2, 3, sorted 1 to 5. An interval of 0.5 leaves 0.25 on each
        ' side, and the expected values fit position p × n + 0.5 with linear interpolation: 0.25 ×
        ' 5 + 0.5 = 1.75, 0.75 × 5 + 0.5 = 4.25, median at 3. Row 0 still holds 5 afterwards.
        Dim x(,) As Single = {{9, 5}, {9, 1}, {9, 4}, {9, 2}, {9, 3}}
        Dim lower, upper, median As Double
        modBayesDLL.CredibleInterval(2, 0, 4, x, 0.5, lower, upper, median)
        Assert.Equal(1.75, lower, 6)
        Assert.Equal(4.25, upper, 6)
        Assert.Equal(3.0, median, 6)
        Assert.Equal(5.0F, x(0, 1))

        Dim sorted As Single() = {1, 2, 3, 4, 5}
        ' Positions outside the samples are clamped to the ends: 0.05 gives 0.75, the first value;
        ' 0.95 gives 5.25, the last.
        Assert.Equal(1.0, modBayesDLL.XFromProportion(5, sorted, 0.05))
        Assert.Equal(5.0, modBayesDLL.XFromProportion(5, sorted, 0.95))
    End Sub

    <Fact>
    Public Sub PathIsDividedAtTheLastBackslashAndPeriod()
        Dim p As New CPathDivide("C:\a\b.c.txt")
        Assert.Equal("C:\a", p.Directory)
        Assert.Equal("b.c", p.NameOnly)
        Assert.Equal("txt", p.Extension)
        Assert.Equal("b.c.txt", p.NamePlusExtension)

        p.ReInitialize("plain")
        Assert.Equal("", p.Directory)
        Assert.Equal("plain", p.NameOnly)
        Assert.Equal("", p.Extension)
        p.ReInitialize("dir\.cfg")
        Assert.Equal("", p.NameOnly)
        Assert.Equal("cfg", p.Extension)
        p.ReInitialize("name.")
        Assert.Equal("name", p.NameOnly)
        Assert.Equal("", p.Extension)
    End Sub

    Private Shared Function Row(ByVal cell As String) As ListViewItem
        Return New ListViewItem(New String() {"first", cell})
    End Function

    <Fact>
    Public Sub ListViewItemsCompareAsTextNumberOrDate()
        Dim text As New ListViewItemComparer(1, ListViewItemComparer.DataType.xString, False)
        Assert.True(text.Compare(Row("10"), Row("9")) < 0)
        Dim number As New ListViewItemComparer(1, ListViewItemComparer.DataType.xNumeric, False)
        Assert.True(number.Compare(Row("10"), Row("9")) > 0)
        ' Text that is no number compares equal to 0.
        Assert.Equal(0, number.Compare(Row("abc"), Row("0")))
        Dim dates As New ListViewItemComparer(1, ListViewItemComparer.DataType.xDate, False)
        Assert.True(dates.Compare(Row("2020-01-02"), Row("2019-12-31")) > 0)
        Dim backwards As New ListViewItemComparer(1, ListViewItemComparer.DataType.xNumeric, True)
        Assert.True(backwards.Compare(Row("10"), Row("9")) < 0)
    End Sub

    <Fact>
    Public Sub VersionAndBuildAreShownAsTheAboutBoxShowsThem()
        Assert.Equal("6.0.0", modBuildNumber.GetFullVersionForDisplay())
        Assert.Equal(848, modBuildNumber.GetBuildNumberInSource())
    End Sub

    <Fact>
    Public Sub SavedErrorDescriptionIsAddedOnce()
        ' The description is appended after a blank line once, and the next call finds none; with
        ' an empty message only the description is returned.
        Lib_ErrorMessages.SaveErrDescription("disk full")
        Assert.Equal("Could not save." & vbCrLf & vbCrLf & "disk full", Lib_ErrorMessages.MakeAugmentedErrorMessage("Could not save."))
        Assert.Equal("Could not save.", Lib_ErrorMessages.MakeAugmentedErrorMessage("Could not save."))
        Lib_ErrorMessages.SaveErrDescription("disk full")
        Assert.Equal("disk full", Lib_ErrorMessages.MakeAugmentedErrorMessage(""))
    End Sub

    <Fact>
    Public Sub ExtraWhiteSpaceIsRemoved()
        ' Runs of spaces shrink to one, each line is trimmed, and blank lines between two lines
        ' are dropped.
        Assert.Equal("a b" & vbCrLf & "c", Lib_Digress.RemoveExtraWhiteSpace("  a    b " & vbCrLf & vbCrLf & vbCrLf & "  c  "))
    End Sub

    <Fact>
    Public Sub CollectionsKeepTheirRules()
        ' A duplicate key throws, a missing key reads as 0, and the indexer adds or replaces.
        Dim d As New IntegerDictionary()
        d.Add("a", 1)
        Assert.Throws(Of ArgumentException)(Sub() d.Add("a", 2))
        Assert.Equal(0, d("missing"))
        d("b") = 5
        Assert.Equal(5, d("b"))

        Dim c As New IntegerCollection()
        c.Add(7)
        Assert.Throws(Of IndexOutOfRangeException)(Sub() c.Remove(1))
        c.Remove(0)
        Assert.Equal(0, c.Count)

        Dim controls As New MyControlCollection()
        Dim b As New Button()
        controls.Add(b)
        ' Removing a control that is not held changes nothing; removal matches the same object.
        controls.Remove(New Button())
        Assert.Same(b, controls(0))
        controls.Remove(b)
        Assert.Equal(0, controls.Count)
    End Sub
End Class
