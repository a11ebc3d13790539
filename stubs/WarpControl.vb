' Stand-in for WarpControl, the handheld's screen, keypad and buzzer SDK (WarpFrame, WarpField, WarpBox, WarpHWBcr,
' WarpCtrl): plain WinForms controls with the members 009_CommonMove sets. WarpFrame.Open shows the frame in a
' window of its own; Input waits for a key there: Enter gives 2005 (ENT), F1 gives 2007 (the Q1 key), any other key
' 9999. The buzzer and the barcode reader settings do nothing.
Namespace WarpControl

    Public Enum FontSizes
        Small
    End Enum

    Public Enum BoxTypes
        Normal
    End Enum

    Public Enum DrawModes
        Stretch
    End Enum

    Public Enum WarpSelect
        OK
        Q1
        OKCancel
    End Enum

    Public Class Flags
        Public Secret, Clear, Reverse, UPC_EAN_JAN, SevenCheckForNW7, TransferStartStopChar, UpcToJanConvert As Boolean
    End Class

    Public Class WarpFrame
        Inherits Panel
        Public Shadows BackColor As Integer
        Public UseMacro As Boolean
        Public UseMacroFileName As String
        Private mfrmScreen As Form
        Private mintKey As Short

        ' The frame takes the screen: it moves into a window of its own, which takes the keys.
        Public Function Open() As Integer
            mfrmScreen = New Form With {.ClientSize = Size, .KeyPreview = True}
            AddHandler mfrmScreen.KeyDown, AddressOf OnKey
            mfrmScreen.Controls.Add(Me)
            mfrmScreen.Show()
            Return 0
        End Function

        Public Function Close() As Integer
            mfrmScreen.Dispose()
            Return 0
        End Function

        Public Function Input(ByVal field As WarpField) As Short
            mintKey = 0
            While mintKey = 0 AndAlso Not mfrmScreen.IsDisposed
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Return mintKey
        End Function

        Private Sub OnKey(ByVal sender As Object, ByVal e As KeyEventArgs)
            mintKey = If(e.KeyCode = Keys.Return, 2005S, If(e.KeyCode = Keys.F1, 2007S, 9999S))
        End Sub
    End Class

    Public Class WarpField
        Inherits Label
        Public Shadows BackColor, ForeColor As Integer
        Public DecimalPointPosition, Length As Integer
        Public FontSize As FontSizes
        Public Format, MacroBcr, MacroIn, MacroKey, MacroOut As String
        Public ReadOnly InputMode, InputAttribute As New Flags

        Public Sub Puts(ByVal text As String)
            Me.Text = text
        End Sub
    End Class

    Public Class WarpBox
        Inherits Label
        Public Shadows BackColor, ForeColor As Integer
        Public BoxType As BoxTypes
        Public DrawMode As DrawModes
        Public Shadows Image As String

        Public Sub SetImage(ByVal path As String)
            Image = path
        End Sub
    End Class

    Public Class WarpHWBcr
        Inherits System.ComponentModel.Component
        Public DiscreteFirstLen, DiscreteSecondLen, InterleavedFirstLen, InterleavedSecondLen As Integer
        Public ReadOnly Decode, OptionCode As New Flags
    End Class

    Public Class WarpCtrl
        Public Sub BeepEx(ByVal pattern As String)
        End Sub
    End Class

End Namespace
