Option Strict Off
Option Explicit On

Imports Ralrinor.Terminal.modPublic

Namespace Ralrinor.Terminal
''' <summary>
''' Message form that shows one error picture, chosen in Load by searching the image name for a
''' four-digit code. Every picture box sits at the same place (0, 48) with the same size (475 x 96),
''' so the boxes are stacked and the visibility flags alone decide which one is seen.
''' </summary>
Public Class frmWrpMsg

    ''' <summary>
    ''' Nothing until pImgFile is set. It must be set before the form loads, because Load is the
    ''' only place it is read.
    ''' </summary>
    Dim mstrImgFile As String
    ''' <summary>
    ''' Holds the return code left by the key that closed the form: 13 for Enter, 1 for F1 and 2 for
    ''' F2. Only KeyDown writes it. A form closed any other way keeps the Integer default 0, so
    ''' pRtnCode then reads "0".
    ''' </summary>
    Dim mintRtnCode As Integer
    ''' <summary>
    ''' Holds the value given through pSelection, and only the Enter case reads it. It starts at 0,
    ''' so unless a caller sets exactly 2, Enter does nothing and only F1 or F2 can close the form.
    ''' </summary>
    Dim mintSelection As Integer


    ''' <summary>
    ''' Picks exactly one picture to show. Load runs once per form, so changing pImgFile later does
    ''' not change the picture.
    ''' </summary>
    Private Sub frmWrpMsg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Resolution
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            ' Called only when the primary screen is exactly 240 pixels wide. Any other width
            ' keeps the designer layout.
            VGAtoQVGA(CType(Me, Control))
        End If

        ' If mstrImgFile is Nothing, the first Contains call throws before any visibility is set.
        ' Every picture box then keeps its designer visibility, and sMain is skipped.
        Try
            ' The E066 checks must stay ahead of the plain checks. An alternate name also contains
            ' the bare code, so "E066_0010" would otherwise match the later "0010" branch and show
            ' CodePic0010. Contains is ordinal and case-sensitive, so "e066" does not select the
            ' alternate set. The first matching branch wins, so a name holding two codes shows the
            ' earlier one.
            If mstrImgFile.Contains("0010") And mstrImgFile.Contains("E066") Then
                ' Each branch sets all nineteen flags, not just the one it wants. The designer
                ' leaves every code picture visible, and controls added earlier to Controls sit on
                ' top, with CodePicAlt2050 topmost. A box left out of a branch would stay visible
                ' and could cover the chosen picture.
                WarpBox1.Visible = False
                ' A name such as "MSG_E066_0010.bmp" lands here, because it holds both "E066" and
                ' "0010". And does not short-circuit, so both Contains calls run even when the
                ' first is False; each call only reads the string. Among E066 names "0010" is
                ' tested first, so "E066_00100" also stops here through its leading "0010", even
                ' though it contains "0100" too.
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = True
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("0020") And mstrImgFile.Contains("E066") Then
                ' Reached when "E066" is present, "0010" is absent and "0020" is present. For
                ' example, "E066_0020" shows CodePicAlt0020. As in every branch, exactly one of
                ' the nineteen assignments below is True.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = True
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("0100") And mstrImgFile.Contains("E066") Then
                ' In the E066 order, "0010" and "0020" are tested before "0100". So "E066_0100"
                ' reaches this branch only because neither earlier code occurs in it. A name
                ' holding "E066", "0020" and "0100" stops at the previous branch instead.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = True
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("0230") And mstrImgFile.Contains("E066") Then
                ' "E066_0230" shows CodePicAlt0230. Only the Alt box for the code turns on. The
                ' plain CodePic0230 stays hidden, so a plain picture and its Alt partner are never
                ' shown together.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = True
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("2010") And mstrImgFile.Contains("E066") Then
                ' "E066_2010" lands here, but "E066_20100" does not. Its digits also contain
                ' "0100", which the third E066 branch tests first, so that name shows
                ' CodePicAlt0100 instead of CodePicAlt2010.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = True
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("2020") And mstrImgFile.Contains("E066") Then
                ' The name is searched, not parsed, so the code may sit anywhere in it.
                ' "2020_E066.bmp" and "E066x2020" both land here, provided no code tested earlier
                ' also occurs.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = True
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("2030") And mstrImgFile.Contains("E066") Then
                ' A new code needs a branch in each set, because the E066 branches only cover
                ' names with "E066". It also needs a False line for its box in every existing
                ' branch and in the Else, so that exactly one box stays visible.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = True
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("2040") And mstrImgFile.Contains("E066") Then
                ' A new E066 branch has to go before the first plain branch, or a name holding
                ' that code and "E066" would be taken by a plain code branch. Placing it among the
                ' other E066 branches also sets which code wins when a name holds two.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = True
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("2050") And mstrImgFile.Contains("E066") Then
                ' This is the last E066 branch. An "E066" name that holds none of the nine codes
                ' fails every plain branch too, because they test the same codes, and it ends in
                ' the Else.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = True
            ElseIf mstrImgFile.Contains("0100") Then
                ' The plain branches start here. Any name that reaches this point either lacks
                ' "E066" or holds none of the nine codes, so in effect these branches handle names
                ' without "E066". Their order differs from the E066 set: "0100" is tested before
                ' "0010". So "ERR_00100" shows CodePic0100 here, while "E066_00100" shows
                ' CodePicAlt0010.
                WarpBox1.Visible = False
                CodePic0100.Visible = True
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("0010") Then
                ' "ERR_0010" lands here. Because "0100" is tested first in this set, a name
                ' holding both codes shows CodePic0100, not CodePic0010.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = True
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("0230") Then
                ' In this set "0230" is tested ahead of "0020", the reverse of the E066 order. A
                ' plain name holding both codes shows CodePic0230, while an E066 name holding both
                ' shows CodePicAlt0020.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = True
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("0020") Then
                ' "ERR_0020" lands here only when none of "0100", "0010" or "0230" occurs in the
                ' name.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = True
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("2010") Then
                ' "ERR_2010" lands here, but "ERR_20100" does not. That name also contains "0100",
                ' which the first plain branch takes, so it shows CodePic0100.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = True
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("2020") Then
                ' "ERR_2020" lands here. A name such as "ERR_20200" does too, since its other
                ' four-digit run "0200" is not one of the tested codes.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = True
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("2030") Then
                ' "ERR_2030" lands here when no code tested earlier occurs. A name holding both
                ' "2030" and "2040" stops here, because the later "2040" branch is never reached.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = True
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("2040") Then
                ' "ERR_2040" shows CodePic2040. Like every plain branch, this one also hides all
                ' nine Alt boxes.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = True
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            ElseIf mstrImgFile.Contains("2050") Then
                ' This is the last code test. A name that fails it holds none of the nine codes in
                ' any position, so only WarpBox1 is left to show.
                WarpBox1.Visible = False
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = True
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            Else
                ' No code matched, so only WarpBox1 shows. It occupies the same place and size as
                ' the code pictures.
                WarpBox1.Visible = True
                ' Both code-free names and "E066" names without a code reach this branch. For
                ' example, "E066_9999" shows WarpBox1, because "E066" alone selects no picture.
                CodePic0100.Visible = False
                CodePic0010.Visible = False
                CodePic0230.Visible = False
                CodePic0020.Visible = False
                CodePic2010.Visible = False
                CodePic2020.Visible = False
                CodePic2030.Visible = False
                CodePic2040.Visible = False
                CodePic2050.Visible = False
                CodePicAlt0010.Visible = False
                CodePicAlt0020.Visible = False
                CodePicAlt0100.Visible = False
                CodePicAlt0230.Visible = False
                CodePicAlt2010.Visible = False
                CodePicAlt2020.Visible = False
                CodePicAlt2030.Visible = False
                CodePicAlt2040.Visible = False
                CodePicAlt2050.Visible = False
            End If


            '各処理実行
            Call sMain()

        Catch ex As Exception
            ' The error is logged and not rethrown, so the form still opens with whatever
            ' visibility had been set before the failure.
            Call sErrLog(gAppName, "frmWrpMsg_Load", ex.ToString)
        End Try

    End Sub

    Sub sMain()

    End Sub
    ''' <summary>
    ''' ビットマップの名称を設定します
    ''' </summary>
    ''' <value>ビットマップの名称</value>
    Public WriteOnly Property pImgFile() As String
        Set(ByVal Value As String)
            ' The value is only stored here. Matching happens in Load.
            mstrImgFile = Value
        End Set
    End Property
    ''' <summary>
    ''' パラメーター
    ''' </summary>
    Public WriteOnly Property pSelection() As Integer
        Set(ByVal Value As Integer)
            ' Unlike pImgFile, this value is read when a key is pressed, not in Load. Setting it
            ' after the form has loaded still changes how Enter behaves, as long as it is set
            ' before Enter is pressed.
            mintSelection = Value
        End Set
    End Property

    ''' <summary>
    ''' 作業コードを取得します
    ''' </summary>
    Public ReadOnly Property pRtnCode() As String
        Get
            ' The integer is returned as text; CStr(5) gives "5".
            Return CStr(mintRtnCode)
        End Get
    End Property


    ''' <summary>
    ''' Both sides of each comparison come from Keys names. Keys.Return and Keys.Enter share the
    ''' value 13, so e.KeyCode.ToString and Keys.Return.ToString give the same text for that key,
    ''' whichever of the two names the enum returns. F1 and F2 are compared against literals, which
    ''' must match their enum names exactly.
    ''' </summary>
    Private Sub frmWrpMsg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Keys are matched by their enum name as a string, so each Case must spell the exact name
        ' that ToString returns.
        Select Case e.KeyCode.ToString

            ' Enter confirms a two-button message (pSelection 2) with the return code Keys.Return, and
            ' leaves a one-button message open.
            Case Keys.Return.ToString()   'Enter
                ' Only exactly 2 enables Enter. With the default 0, or any other value such as 1,
                ' the key falls through and the form stays open until F1 or F2 is pressed.
                If mintSelection = 2 Then
                    ' Option Strict Off lets the Keys value be stored in the Integer without a
                    ' cast. Keys.Return is 13, so pRtnCode afterwards returns "13".
                    mintRtnCode = Keys.Return
                    ' The code is assigned before Close, so it is already set by the time the form
                    ' closes and the caller reads pRtnCode.
                    Me.Close()
                End If

            ' F1 and F2 close the form, each leaving its own return code.
            Case "F1"
                ' F1 closes the form whatever mintSelection holds, so it works for one- and
                ' two-button messages alike. pRtnCode then returns "1".
                mintRtnCode = 1
                Me.Close()

            ' F2, like F1, closes the form whatever mintSelection holds. Repeated presses after
            ' Close find no open form to act on.
            Case "F2"
                ' pRtnCode then returns "2", which tells it apart from F1's "1", Enter's "13" and
                ' the untouched "0".
                mintRtnCode = 2
                ' The return code is stored first, so that it is set when the form closes.
                Me.Close()

            ' Every other key is ignored, so the form stays open.
            Case Else
        End Select

    End Sub
End Class
End Namespace
