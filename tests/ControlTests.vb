''' <summary>
''' Drives the library's wrappers around Windows Forms controls and its Tag readers by raising the
''' controls' own events, then checks the text shown and how many Change events were raised. Within
''' a test each step starts from the value the step before left, and the change count adds up across
''' all of them.
''' </summary>
Public Class ControlTests

    ''' <summary>
    ''' A TextBox whose Leave, Validating and KeyUp events a test can raise.
    ''' </summary>
    Private Class TestBox
        Inherits TextBox
        ''' <summary>
        ''' The On... methods are protected; these wrappers let a test raise the events the wrapper
        ''' listens to.
        ''' </summary>
        Public Sub DoLeave()
            OnLeave(EventArgs.Empty)
        End Sub
        Public Sub DoValidating()
            OnValidating(New ComponentModel.CancelEventArgs())
        End Sub
        Public Sub DoKeyUp(ByVal key As Keys)
            OnKeyUp(New KeyEventArgs(key))
        End Sub
    End Class

    <Fact>
    Public Sub DecimalBoxStepsClampsAndRestores()
        Dim tb As New TestBox With {.Text = "2.50"}
        Dim box As New CTextBoxDecimal(tb, 0D, 10D, 1D)
        Dim changes As Integer = 0
        AddHandler box.Change, Sub() changes += 1

        ' A step is one unit of the last shown decimal place, so 2.50 moves by 0.01; Down steps
        ' back and SmallDecrement moves up, as on a vertical scroll bar. ThumbTrack changes
        ' nothing and raises no Change, leaving 3.
        box.IncrementTextBox(True)
        Assert.Equal("2.51", tb.Text)
        tb.DoKeyUp(Keys.Down)
        Assert.Equal("2.50", tb.Text)
        box.IncrementTextBox(New ScrollEventArgs(ScrollEventType.SmallDecrement, 0))
        Assert.Equal("2.51", tb.Text)
        box.IncrementTextBox(New ScrollEventArgs(ScrollEventType.ThumbTrack, 0))
        Assert.Equal(3, changes)

        tb.Text = "9.995"
        box.IncrementTextBox(New ScrollEventArgs(ScrollEventType.LargeDecrement, 0))
        Assert.Equal("9.996", tb.Text)
        ' 12.345 is clamped to the maximum 10 keeping three decimals, text that is no number is
        ' restored to the last value, and -3 is clamped to the minimum shown as 0; together with
        ' the step to 9.996 these raise four Changes.
        tb.Text = "12.345"
        box.IncrementTextBox(True)
        Assert.Equal("10.000", tb.Text)
        tb.Text = "abc"
        tb.DoLeave()
        Assert.Equal("10.000", tb.Text)
        tb.Text = "-3"
        tb.DoKeyUp(Keys.Enter)
        Assert.Equal("0", tb.Text)
        Assert.Equal(7, changes)
    End Sub

    <Fact>
    Public Sub IntegerBoxStepsClampsAndRestores()
        Dim tb As New TestBox With {.Text = "4"}
        Dim box As New CTextBoxInteger(tb, 1, 5, 3)
        Dim changes As Integer = 0
        AddHandler box.Change, Sub() changes += 1

        ' From 4 SmallDecrement moves up to the maximum 5, where LargeDecrement stays.
        box.IncrementTextBox(New ScrollEventArgs(ScrollEventType.SmallDecrement, 0))
        Assert.Equal("5", tb.Text)
        box.IncrementTextBox(New ScrollEventArgs(ScrollEventType.LargeDecrement, 0))
        Assert.Equal("5", tb.Text)
        box.IncrementTextBox(New ScrollEventArgs(ScrollEventType.SmallIncrement, 0))
        Assert.Equal("4", tb.Text)
        box.IncrementTextBox(New ScrollEventArgs(ScrollEventType.EndScroll, 0))
        Assert.Equal(3, changes)

        ' 3.7 is rounded to 4, 0 is clamped to the minimum 1, and text that is no number goes back
        ' to 1; each raises one Change.
        tb.Text = "3.7"
        tb.DoLeave()
        Assert.Equal("4", tb.Text)
        tb.Text = "0"
        tb.DoValidating()
        Assert.Equal("1", tb.Text)
        tb.Text = "abc"
        tb.DoKeyUp(Keys.Enter)
        Assert.Equal("1", tb.Text)
        Assert.Equal(6, changes)
    End Sub

    <Fact>
    Public Sub ListBoxRaisesChangeOnlyForRealChangesOnALoadedForm()
        Dim lb As New ListBox()
        Dim list As New CMyListBox(lb)
        Dim changes As Integer = 0
        AddHandler list.Change, Sub() changes += 1
        Try
            CMyListBox.FormIsLoaded = False
            list.ItemsAdd("a")
            list.ItemsAdd("b")
            list.ItemsAdd("c")
            ' While the shared FormIsLoaded is false no Change is raised, even for a change made
            ' on the ListBox itself.
            lb.SelectedIndex = 2
            Assert.Equal(0, changes)

            CMyListBox.FormIsLoaded = True
            ' Setting the index it already has raises nothing; SetSelectedIndex's second argument
            ' decides whether Change is raised, and a change made directly on the ListBox is
            ' reported too.
            list.SelectedIndex = 2
            Assert.Equal(0, changes)
            list.SelectedIndex = 1
            Assert.Equal(1, changes)
            list.SetSelectedIndex(0, False)
            Assert.Equal(1, changes)
            list.SetSelectedIndex(2, True)
            Assert.Equal(2, changes)
            lb.SelectedIndex = 1
            Assert.Equal(3, changes)
            list.ItemsRemoveAt(1)
            list.SetItem(0, "z")
            Assert.Equal(3, changes)
            Assert.Equal("z", list.ItemString(0))
        Finally
            CMyListBox.FormIsLoaded = False
        End Try
    End Sub

    <Fact>
    Public Sub TagsAreReadAsOriginalHelpAndWhatsThisIDs()
        ' The Tag's parts give the original tag, the help ID and the What's This ID; a part that
        ' is no number, a missing part or a Tag that is no string gives 0.
        Dim b As New Button With {.Tag = "5/120/7"}
        Assert.Equal(5, CContextHelper.GetOriginalTag(b))
        Assert.Equal(120, CContextHelper.GetHelpID(b))
        Assert.Equal(7, CContextHelper.GetWhatsThisContextID(b))
        b.Tag = "/x/"
        Assert.Equal(0, CContextHelper.GetHelpID(b))
        b.Tag = 5
        Assert.Equal(0, CContextHelper.GetOriginalTag(b))

        Dim f As New Form()
        Assert.Equal(0, CContextHelper.GetHelpID(f))
        f.Tag = "/3460"
        Assert.Equal(3460, CContextHelper.GetHelpID(f))
        Assert.Equal(0, CContextHelper.GetWhatsThisContextID(f))
        Assert.Equal(2, CContextHelper.SplitIntegerFromObject("1/2", 1))
    End Sub

    <Fact>
    Public Sub TooltipProviderComesFromTheLibrarysDialogs()
        NewRegistry()
        Using about As New formclass_frmAbout()
            ' Only a dialog of the library hands out a ToolTip; a plain Form gives Nothing.
            Assert.Same(about.ToolTip1, CContextHelper.TooltipProviderFromForm(about))
        End Using
        Assert.Null(CContextHelper.TooltipProviderFromForm(New Form()))
    End Sub
End Class
