' A Windows form that works as a small control panel over a MicroStation session through its COM
' object model: it shows and edits the active angle and the X/Y scale, switches level display,
' starts an angle measurement and opens a help PDF. On load it connects to the application, and
' ends the program if the application window is not visible; it then copies the angle accuracy,
' angle and scale into the controls. The angle is read again whenever the form is activated. Scale
' edits are applied when a scale box loses focus or Enter is pressed. ChangeFlag and LastScale
' carry state between the text, key and leave handlers.
Option Strict On

Imports MicroStationDGN

Partial Public Class Main

#Region " usrFunction "
    '=================================
    ' データ宣言
    '=================================
    Private MSApp As MicroStationDGN.Application
    ''' <summary>
    ''' Set by any text change in either scale box and cleared by the next Leave or KeyDown handler,
    ''' which then records LastScale.
    ''' </summary>
    Private ChangeFlag As Boolean = False
    ''' <summary>
    ''' Last scale value entered; it refills a box that is empty or non-numeric, and it becomes the
    ''' shared value when chkAllScale is checked.
    ''' </summary>
    Private LastScale As Double = 1.0

    '=================================
    ' ユーザーが定義した関数
    '=================================

    '起動時処理
    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call LoadApplication()
    End Sub

    'Bentley CADが起動しているか確認
    Private Sub LoadApplication()

        MSApp = New MicroStationDGN.Application

        If MSApp.Visible = False Then
            MessageBox.Show("Bentley製ソフトを先に起動してください。", _
                                    "処理の中止", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)
            ' Quit followed by End stops this program at once, so none of the later code runs
            ' without a visible session.
            MSApp.Quit()
            End
        End If

        '角度の精度を読み込む
        nudAngle.DecimalPlaces = CInt(MSApp.ActiveSettings.AngleAccuracy)

        '現在の角度を取得する
        GetActiveAngle()

        '現在の尺度を取得する
        GetScale()


    End Sub

    'ウィンドウがアクティブになった時
    Private Sub Main_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' MSApp is Nothing after a level handler has failed and cleared it, so this guard skips
        ' the COM call.
        If MSApp Is Nothing Then Return

        '現在の角度を取得する
        GetActiveAngle()

    End Sub

    '現在の角度の値を取得する
    Private Sub GetActiveAngle()
        Dim nActiveAngle As Double = 0.0


        If MSApp Is Nothing Then Return

        ' The application stores the angle in radians; it is converted to degrees and folded once
        ' into 0–360, e.g. -π/2 gives -90, then 270.
        nActiveAngle = MSApp.ActiveSettings.Angle * 180 / Math.PI

        If nActiveAngle < 0 Then
            nActiveAngle += 360
        ElseIf nActiveAngle >= 360 Then
            nActiveAngle -= 360
        End If

        ' The value must lie within the control's Minimum and Maximum. Setting it raises
        ' nudAngle_ValueChanged, which writes the same angle back to the application.
        nudAngle.Value = CDec(nActiveAngle)

    End Sub

    '角度が変わる時
    Private Sub nudAngle_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudAngle.ValueChanged

        If MSApp Is Nothing Then Return

        ' A negative entry is wrapped, e.g. -30 becomes 330. Assigning Value re-enters this
        ' handler, so the wrapped angle is written there and then again by this call.
        If nudAngle.Value < 0 Then
            nudAngle.Value += 360
        End If

        '角度を変更する
        MSApp.ActiveSettings.Angle = Math.PI / 180 * nudAngle.Value

    End Sub

    '全てのレベルの表示をONにする
    Private Sub tsiAllLevelOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsiAllLevelOn.Click
        Try

            Dim eLevel As Level
            For Each eLevel In MSApp.ActiveDesignFile.Levels
                eLevel.IsDisplayed = True
            Next

            MSApp.RedrawAllViews()

        Catch ex As Exception
            ' Any failure clears the session reference and End terminates the program.
            MSApp = Nothing
            End
        End Try
    End Sub

    '全てのレベルの表示をOFFにする
    Private Sub tsiAllLevelOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsiAllLevelOff.Click
        Try

            Dim eLevel As Level
            For Each eLevel In MSApp.ActiveDesignFile.Levels
                ' The active level stays displayed while every other level is hidden.
                If eLevel.IsActive = False Then
                    eLevel.IsDisplayed = False
                Else
                    eLevel.IsDisplayed = True
                End If
            Next

            MSApp.RedrawAllViews()

        Catch ex As Exception
            MSApp = Nothing
            End
        End Try
    End Sub

    ' 閉じる前に
    Private Sub Main_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        WindowState = FormWindowState.Normal
    End Sub

    'マウスカーソルがツールストリップ上に来たときに見ているコントロールをツールストリップに移す
    '（タッチパッドではスクロールが効かないため）
    Private Sub ToolStrip1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStrip1.MouseEnter
        Me.Select(True, True)
    End Sub

    'ヘルプ
    Private Sub tsiHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsiHelp.Click
        Try
            ' Opens the help PDF from the application directory with its associated program; any
            ' failure is shown as the full exception text.
            System.Diagnostics.Process.Start _
                (System.IO.Path.Combine _
                    (My.Application.Info.DirectoryPath, "Torisetsu.pdf"))
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    '現在の尺度を取得する
    Private Sub GetScale()

        If MSApp Is Nothing Then Return

        ' Six decimals are shown, e.g. a scale of 1 appears as "1.000000".
        txtScaleX.Text = MSApp.ActiveSettings.Scale.X.ToString("0.000000")
        txtScaleY.Text = MSApp.ActiveSettings.Scale.Y.ToString("0.000000")

    End Sub

    '尺度を設定する（Zはそのまま）
    Private Sub SetScale()
        ' The current scale is read first so that Z keeps its value and only X and Y are replaced.
        Dim pScale As Point3d = MSApp.ActiveSettings.Scale
        Dim value As Double

        ' A box that is empty or holds no number is refilled first, since every caller parses the
        ' box afterwards.
        If Not Double.TryParse(txtScaleX.Text, value) Then txtScaleX.Text = LastScale.ToString
        If Not Double.TryParse(txtScaleY.Text, value) Then txtScaleY.Text = LastScale.ToString

        ' After the refill above, both boxes hold numbers, so Parse succeeds.
        pScale.X = Double.Parse(txtScaleX.Text)
        pScale.Y = Double.Parse(txtScaleY.Text)
        MSApp.ActiveSettings.Scale = pScale

    End Sub

    'X尺度とY尺度を同じ値にする
    Private Sub SetScale(ByVal value As String)
        txtScaleX.Text = value
        txtScaleY.Text = value
        ' Both boxes receive the value; if it is not numeric, SetScale() refills both from
        ' LastScale before applying.
        SetScale()
    End Sub

#End Region


    Private Sub txtScaleX_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScaleX.Leave
        ' When chkAllScale is checked, the X text is copied to Y before the scale is applied.
        If chkAllScale.Checked = False Then
            SetScale()
        Else
            SetScale(txtScaleX.Text)
        End If
        If ChangeFlag = True Then
            ' SetScale has already made the box numeric, so Parse succeeds. If the input was
            ' "abc", the box is refilled with LastScale and LastScale stays the same.
            LastScale = Double.Parse(txtScaleX.Text)
            ChangeFlag = False
        End If
    End Sub

    Private Sub txtScaleY_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScaleY.Leave
        If chkAllScale.Checked = False Then
            SetScale()
        Else
            SetScale(txtScaleY.Text)
        End If
        If ChangeFlag = True Then
            LastScale = Double.Parse(txtScaleY.Text)
            ChangeFlag = False
        End If
    End Sub

    Private Sub txtScaleX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtScaleX.KeyDown
        Dim value As Double
        ' Only Enter applies the scale; other keys fall through to the ChangeFlag step. KeyDown
        ' fires before the pressed key changes the text, so the flag reflects edits made earlier.
        If e.KeyCode = Keys.Enter Then
            If chkAllScale.Checked = False Then
                SetScale()
            Else
                SetScale(txtScaleX.Text)
            End If
        End If
        If ChangeFlag = True Then
            ' Empty text is refilled from LastScale and selected, so the key pressed replaces it.
            ' Text that is not a number yet, such as a lone minus sign, leaves LastScale as it is.
            If txtScaleX.Text.Length = 0 Then
                txtScaleX.Text = LastScale.ToString
                txtScaleX.SelectAll()
            End If
            If Double.TryParse(txtScaleX.Text, value) Then LastScale = value
            ChangeFlag = False
        End If
    End Sub

    Private Sub txtScaleY_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtScaleY.KeyDown
        Dim value As Double
        If e.KeyCode = Keys.Enter Then
            If chkAllScale.Checked = False Then
                SetScale()
            Else
                SetScale(txtScaleY.Text)
            End If
        End If
        If ChangeFlag = True Then
            If txtScaleY.Text.Length = 0 Then
                txtScaleY.Text = LastScale.ToString
                txtScaleY.SelectAll()
            End If
            If Double.TryParse(txtScaleY.Text, value) Then LastScale = value
            ChangeFlag = False
        End If
    End Sub

    Private Sub txtScale_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScaleX.TextChanged, txtScaleY.TextChanged
        ' Both scale boxes share this handler, so one flag covers edits in either box.
        ChangeFlag = True
    End Sub

    Private Sub chkAllScale_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllScale.CheckedChanged
        If chkAllScale.Checked = True Then
            ' Checking applies LastScale to both axes, e.g. a LastScale of 2 sets X and Y to 2;
            ' unchecking changes nothing.
            SetScale(LastScale.ToString)
        End If
    End Sub

    Private Sub btnAngle0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAngle0.Click
        ' Triggers nudAngle_ValueChanged, which sets the application's active angle to 0.
        nudAngle.Value = 0
    End Sub

    Private Sub tsiAngleLine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsiAngleLine.Click
        Dim angleMeasure As FUAngleMeasure
        ' The measurement object receives the same application reference that this form uses.
        angleMeasure = New FUAngleMeasure(MSApp)
        angleMeasure.StartMeasure()
    End Sub

    Private Sub Main_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Me.Select(True, True)
    End Sub

End Class
