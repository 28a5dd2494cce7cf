' Orders ListView rows by the text of one subitem column, read as dates, decimals or plain strings
' according to the DataType chosen at construction. It implements the non-generic IComparer, so it
' can be handed to anything that sorts with one. A reverse flag set at construction negates every
' result, flipping the order without changing how values are parsed.
Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Class ListViewItemComparer
    Implements IComparer

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Enum DataType
        xString
        xNumeric
        xDate
    End Enum

    Public Property Column As Integer
        Set(ByVal Value As Integer)
            m_Column = Value
        End Set
        Get
            Column = m_Column
        End Get
    End Property
    Private m_Column As Integer

    Private m_SortBackwards As Boolean

    Private m_DataType As DataType

    ''' <summary>
    ''' Column is set through its property; it must be a valid subitem index for every row that gets
    ''' compared.
    ''' </summary>
    Public Sub New(ByVal columnIndex As Integer, ByVal dt As DataType, ByVal SortBackwards As Boolean)
        Column = columnIndex
        m_DataType = dt
        m_SortBackwards = SortBackwards
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim lvi1 As System.Windows.Forms.ListViewItem
        Dim lvi2 As System.Windows.Forms.ListViewItem
        Dim T1 As String
        Dim T2 As String

        ' If m_DataType holds a value outside the three cases, the result stays 0 and all rows
        ' compare equal.
        Compare = 0

        lvi1 = CType(x, System.Windows.Forms.ListViewItem)
        lvi2 = CType(y, System.Windows.Forms.ListViewItem)
        ' SubItems.Item throws when a row has fewer subitems than Column + 1.
        T1 = lvi1.SubItems.Item(Column).Text
        T2 = lvi2.SubItems.Item(Column).Text
        Select Case m_DataType
            Case DataType.xDate
                Dim d1 As Date
                Dim d2 As Date
                Try
                    ' Unparseable dates count as today, so such rows sort among today's entries
                    ' rather than failing the sort.
                    d1 = DateTime.Parse(T1)
                Catch
                    d1 = DateTime.Today
                End Try
                Try
                    d2 = DateTime.Parse(T2)
                Catch
                    d2 = DateTime.Today
                End Try
                Compare = DateTime.Compare(d1, d2)
            Case DataType.xNumeric
                Dim N1 As Decimal
                Dim N2 As Decimal
                Try
                    ' Unparseable numbers count as 0. For example, "abc" against "5" compares 0
                    ' with 5 and gives -1, or 1 when sorting backwards.
                    N1 = Decimal.Parse(T1)
                Catch
                    N1 = 0
                End Try
                Try
                    N2 = Decimal.Parse(T2)
                Catch
                    N2 = 0
                End Try
                Compare = Decimal.Compare(N1, N2)
            Case DataType.xString
                ' String.Compare with two arguments is culture-sensitive and case-sensitive.
                Compare = String.Compare(T1, T2)
        End Select

        If m_SortBackwards Then
            Compare = -Compare
        End If
    End Function
End Class
End Namespace
