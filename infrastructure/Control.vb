Imports System.ComponentModel
Imports System.Drawing

Namespace TALMEBEX.Infrastructure.Control

    Public Enum AcceptedType
        Text
        Numeric
    End Enum

    ''' <summary>
    ''' Extends controls with entry rules: a text box of type Numeric takes digit keys only, a minus
    ''' sign only when it can be negative, and no more digits than its integer length (when above 0).
    ''' </summary>
    Public Class WICExtender
        Inherits Component

        ''' <summary>
        ''' Both maps are read at key-press time, so the Set calls may come before or after
        ''' SetValueType; a later call for the same control overwrites its value.
        ''' </summary>
        Private ReadOnly _canBeNegative As New Dictionary(Of System.Windows.Forms.Control, Boolean)
        Private ReadOnly _integerLength As New Dictionary(Of System.Windows.Forms.Control, Byte)

        Public Sub SetRequired(ByVal control As System.Windows.Forms.Control, ByVal value As Boolean)
        End Sub

        Public Sub SetCanBeNegative(ByVal control As System.Windows.Forms.Control, ByVal value As Boolean)
            _canBeNegative(control) = value
        End Sub

        Public Sub SetIntegerLength(ByVal control As System.Windows.Forms.Control, ByVal value As Byte)
            _integerLength(control) = value
        End Sub

        Public Sub SetValueType(ByVal control As System.Windows.Forms.Control, ByVal value As AcceptedType)
            ' Only a TextBox set to Numeric gets the filter; a later call with Text does not
            ' detach it, and a repeat Numeric call attaches it twice with the same outcome.
            If value = AcceptedType.Numeric AndAlso TypeOf control Is TextBox Then AddHandler control.KeyPress, AddressOf NumericKeyPress
        End Sub

        Private Sub NumericKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            Dim box As TextBox = DirectCast(sender, TextBox)
            ' Control characters such as Backspace and Ctrl-key combinations pass without any
            ' check.
            If Char.IsControl(e.KeyChar) Then Return
            If e.KeyChar = "-"c Then
                ' A control with no CanBeNegative entry counts as False, so the minus is rejected;
                ' the sign's position and count are not checked.
                e.Handled = Not (_canBeNegative.ContainsKey(box) AndAlso _canBeNegative(box))
            ElseIf e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c Then
                Dim length As Byte = 0
                ' TryGetValue leaves length at 0 for a control never given an integer length,
                ' which means no digit limit.
                _integerLength.TryGetValue(box, length)
                ' Counts digits in the text as it will be once the key replaces the selection:
                ' with text 1234, limit 4 and nothing selected, 4 digits remain and the key is
                ' rejected; with 23 selected, 14 remains, 2 digits, so it is accepted.
                Dim digits As Integer = box.Text.Remove(box.SelectionStart, box.SelectionLength).Count(AddressOf Char.IsDigit)
                e.Handled = length > 0 AndAlso digits >= length
            Else
                ' Every other character is rejected, the decimal point included.
                e.Handled = True
            End If
        End Sub
    End Class

    Public Class WICComboBox
        Inherits ComboBox

        Public Property AllowNull() As Boolean
        Public Property MyList() As Object
        Public Property MyActiveList() As Object
        Public Property [ReadOnly]() As Boolean
        Public Property Type() As AcceptedType
    End Class

    Public Class WICDataGridView
        Inherits DataGridView

        Public Property AddRowButton() As Button
        Public Property RemoveRowButton() As Button
        Public Property RowEditing() As Integer
        Public Property RowValid() As Boolean

        ''' <summary>
        ''' Applies the program's grid look.
        ''' </summary>
        Public Sub SetGridStyle()
            BorderStyle = BorderStyle.FixedSingle
            ' The bold font is derived from the grid's current Font, so a later Font change does
            ' not update the headers.
            ColumnHeadersDefaultCellStyle.Font = New Font(Font, FontStyle.Bold)
            RowTemplate.Height = 20
        End Sub
    End Class

End Namespace

Namespace TALMEBEX.Infrastructure.Layout

    ''' <summary>
    ''' Base of the program's screens: a header across the top and the modified-by labels.
    ''' </summary>
    Public Class BaseClass_Form
        Inherits Form

        Private ReadOnly _header As New Label With {.Dock = DockStyle.Top, .Height = 24, .TextAlign = ContentAlignment.MiddleLeft, .Font = New Font("Tahoma", 10.0!, FontStyle.Bold)}
        Public lblmodifiedDate As New Label With {.AutoSize = True, .Location = New Point(300, 485)}
        Public lblModifiedUser As New Label With {.AutoSize = True, .Location = New Point(12, 485)}
        ''' <summary>
        ''' Off-screen and out of the tab order, so it gets focus only when code gives it.
        ''' </summary>
        Public txtFocus As New TextBox With {.Location = New Point(-100, -100), .TabStop = False}

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            Controls.AddRange(New System.Windows.Forms.Control() {_header, lblmodifiedDate, lblModifiedUser, txtFocus})
        End Sub

        Public Property HeaderText() As String
            Get
                Return _header.Text
            End Get
            Set(ByVal value As String)
                ' Presenter.ShowSystemMessage reads this text for the shell's system message.
                _header.Text = value
            End Set
        End Property
    End Class

End Namespace
