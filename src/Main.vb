''' <summary>
''' A form that places the host's active cell turned to follow the cursor, optionally mirrored, and
''' lets the user view and set the host's active scale. Execute hands control to the
''' ILocateCommandEvents methods on this object. The first data point in Accept fixes StartPoint and
''' the mirror axis, creates the base cell and starts dynamics. Dynamics then draws a rotated copy
''' at each cursor move, and the second data point adds that copy to the model and restarts the
''' locate. SharedCellFlag, refreshed from the active cell name on load and on mouse enter, picks
''' which of the two base element fields is used.
''' </summary>
Public Class Main
    Implements MicroStationDGN.ILocateCommandEvents

    ''' <summary>
    ''' Declared WithEvents so the host's Unload event reaches MSApp_Unload.
    ''' </summary>
    Private WithEvents MSapp As MicroStationDGN.Application
    '選択要素があらかじめSharedCellならば
    '変数に格納した上で、選択したセルをコピーし性質を移す
    Private StartSharedElement As MicroStationDGN.SharedCellElement
    'セルであれば
    Private StartElement As MicroStationDGN.CellElement
    '図形のx-y平面上での起点（Point onElement）
    Private StartPoint As MicroStationDGN.Point3d
    ''' <summary>
    ''' Set by IsSharedCell from the active cell name; Dynamics and Accept read it to choose
    ''' StartSharedElement or StartElement, so it must match whichever of the two Accept created.
    ''' </summary>
    Private SharedCellFlag As Boolean
    Private Enum MirrorType
        None
        Horizontal
        Vertical
    End Enum
    ''' <summary>
    ''' Text that chkAllScale copies into all three boxes when it is checked; it starts as the
    ''' unformatted active X scale and is updated by the scale boxes' Leave and KeyDown handlers.
    ''' </summary>
    Private LastScale As String
    Private MirrorFlag As MirrorType
    ''' <summary>
    ''' Raised by any text change in the three scale boxes, including text written by GetScale, and
    ''' cleared once a Leave or KeyDown handler has copied the box's text into LastScale.
    ''' </summary>
    Private ChangeFlag As Boolean = False
    ''' <summary>
    ''' Two points on the mirror axis; Accept places both at StartPoint and moves the second by one
    ''' unit along X or Y.
    ''' </summary>
    Private MirrorPoint(1) As MicroStationDGN.Point3d
    Private RenkeiEndFlag As Boolean = False

    ''' <summary>
    ''' If the host window is not visible, the host is quit and End stops this whole process.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MSapp = New MicroStationDGN.Application

        If Not MSapp.Visible Then
            MessageBox.Show("Bentley製ソフトを先に起動してください。", "処理の中止", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            MSapp.Quit()
            End
        End If

        ' The cell name is read first so SharedCellFlag is ready before any placement starts.
        GetCellName()
        GetScale()
        LastScale = MSapp.ActiveSettings.Scale.X.ToString

        '選択リストボックスに項目を追加
        cboMirror.Items.Add("なし")
        cboMirror.Items.Add("水平")
        cboMirror.Items.Add("垂直")
        ' The items are added before the saved text is assigned, so the text can match an item and
        ' set MirrorFlag through cboMirror_SelectedIndexChanged.
        cboMirror.Text = My.Settings.MirrorType

        RenkeiEndFlag = My.Settings.RenkeiEnd
        cmiRenkeiEnd.Checked = RenkeiEndFlag

        ExpandOption()
    End Sub
    ''' <summary>
    ''' Any COM failure while reading the active cell ends the process instead of leaving the form
    ''' in a partial state.
    ''' </summary>
    Private Sub GetCellName()
        Try
            'アクティブなセルの名前を取得
            txtCellName.Text = MSapp.ActiveSettings.CellName
            '選択したセルのSharedとNonSharelは後で役立つ
            SharedCellFlag = IsSharedCell(txtCellName.Text)
        Catch COMex As System.Runtime.InteropServices.COMException
            End
        End Try
    End Sub
    ''' <summary>
    ''' Six decimals are always shown; for example, a scale of 1 shows as 1.000000. Each write also
    ''' raises ChangeFlag through txtScale_TextChanged.
    ''' </summary>
    Private Sub GetScale()
        'アクティブなスケールファクターの適用
        txtScaleX.Text = MSapp.ActiveSettings.Scale.X.ToString("0.000000")
        txtScaleY.Text = MSapp.ActiveSettings.Scale.Y.ToString("0.000000")
        txtScaleZ.Text = MSapp.ActiveSettings.Scale.Z.ToString("0.000000")
    End Sub
    Private Sub cmiRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiRefresh.Click
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' The process ends when the host unloads a design file, but only if the cmiRenkeiEnd option is
    ''' checked.
    ''' </summary>
    Public Sub MSApp_Unload(ByVal DGNName As String) Handles MSapp.Unload
        If RenkeiEndFlag Then
            End
        End If
    End Sub
    ''' <summary>
    ''' Scale boxes are not refreshed while one of them has focus, so text the user is typing is not
    ''' overwritten.
    ''' </summary>
    Private Sub Main_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        GetCellName()
        If Not txtScaleX.Focused And Not txtScaleY.Focused And Not txtScaleZ.Focused Then
            GetScale()
        End If
    End Sub
    Private Sub btnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecute.Click
        Try
            'ILocateCommandEventsでの運用に切り替え
            MSapp.CommandState.StartLocate(Me)
        Catch COMex As System.Runtime.InteropServices.COMException
            End
        End Try
    End Sub
    ''' <summary>
    ''' The angle is taken from the cursor to StartPoint. For example, with StartPoint at (0,0), a
    ''' cursor at (-1,0) gives DX=1, DY=0 and angle 0, and a cursor at (0,-1) gives angle π/2. Atan2
    ''' keeps the result in radians between -π and π.
    ''' </summary>
    Private Function CreateRotatedElement(ByVal oBase As MicroStationDGN.Element, ByVal inputPoint As MicroStationDGN.Point3d) As MicroStationDGN.Element
        Dim DX As Double = 0
        Dim DY As Double = 0
        Dim Angle As Double = 0

        'ドラッグ中の座標を適時取得
        'DXから＋にならないと倍角が生じる
        DX = StartPoint.X - inputPoint.X
        DY = StartPoint.Y - inputPoint.Y
        Angle = Math.Atan2(DY, DX)

        '任意角度回転
        Dim oElementCopy As MicroStationDGN.Element
        ' Each call works on a clone, so the base cell stays unrotated across the many Dynamics
        ' calls.
        oElementCopy = oBase.Clone
        If MirrorFlag <> MirrorType.None Then
            ' Mirroring comes before rotation, so the axis through StartPoint acts on the cell in
            ' its unrotated orientation.
            oElementCopy.Mirror(MirrorPoint(0), MirrorPoint(1))
        End If
        CreateRotatedElement = oElementCopy
        ' Rotation is about StartPoint around the Z axis only.
        CreateRotatedElement.Rotate(StartPoint, 0, 0, Angle)
    End Function
    Public Sub Cleanup() Implements MicroStationDGN.ILocateCommandEvents.Cleanup
    End Sub
    ''' <summary>
    ''' Runs on each cursor move after StartDynamics and only draws a temporary copy in DrawMode;
    ''' nothing is added to the model here.
    ''' </summary>
    Public Sub Dynamics(ByRef Point As MicroStationDGN.Point3d, ByVal View As MicroStationDGN.View, ByVal DrawMode As MicroStationDGN.MsdDrawingMode) Implements MicroStationDGN.ILocateCommandEvents.Dynamics
        Dim oDynElement As MicroStationDGN.Element
        If SharedCellFlag Then
            oDynElement = CreateRotatedElement(StartSharedElement, Point)
        Else
            oDynElement = CreateRotatedElement(StartElement, Point)
        End If
        oDynElement.Redraw(DrawMode)
    End Sub

    ''' <summary>
    ''' Restarting the locate keeps the command running after a failed pick.
    ''' </summary>
    Public Sub LocateFailed() Implements MicroStationDGN.ILocateCommandEvents.LocateFailed
        MSapp.CommandState.StartLocate(Me)
    End Sub
    Public Sub LocateReset() Implements MicroStationDGN.ILocateCommandEvents.LocateReset
        MSapp.CommandState.StartLocate(Me)
    End Sub
    ''' <summary>
    ''' Both base elements are cleared, so Accept treats the next data point as the first point of a
    ''' new placement.
    ''' </summary>
    Public Sub Start() Implements MicroStationDGN.ILocateCommandEvents.Start
        Dim oLocateCriteria As MicroStationDGN.LocateCriteria
        'どの開始でも次の選択から新しいセルとなる
        StartElement = Nothing
        StartSharedElement = Nothing
        oLocateCriteria = MSapp.CommandState.CreateLocateCriteria(False)
        MSapp.CommandState.SetLocateCriteria(oLocateCriteria)
        MSapp.CommandState.EnableAccuSnap()
        MSapp.ShowCommand("Select Element")
        MSapp.ShowPrompt("セル配置の基準となる要素を選択してください")
    End Sub
    Public Sub LocateFilter(ByVal Element As MicroStationDGN.Element, ByRef Point As MicroStationDGN.Point3d, ByRef Accepted As Boolean) Implements MicroStationDGN.ILocateCommandEvents.LocateFilter
    End Sub
    ''' <summary>
    ''' The first data point fixes StartPoint and creates the active cell there; the next one adds
    ''' the turned cell to the model and starts the locate again for the next cell.
    ''' </summary>
    Public Sub Accept(ByVal Element As MicroStationDGN.Element, ByRef Point As MicroStationDGN.Point3d, ByVal View As MicroStationDGN.View) Implements MicroStationDGN.ILocateCommandEvents.Accept
        ' Once a base cell exists, this is the second data point: the rotated copy is stored, and
        ' the locate restarts, which runs Start and clears both elements.
        If StartElement IsNot Nothing Or StartSharedElement IsNot Nothing Then
            If SharedCellFlag Then
                MSapp.ActiveModelReference.AddElement(CreateRotatedElement(StartSharedElement, Point))
            Else
                MSapp.ActiveModelReference.AddElement(CreateRotatedElement(StartElement, Point))
            End If
            MSapp.CommandState.StartLocate(Me)
            Return
        End If

        ' With StartPoint at (10,5) and Horizontal, the axis runs from (10,5) to (11,5). With
        ' None, both points stay equal, but CreateRotatedElement never mirrors in that case.
        StartPoint = Point
        '鏡映の軸：水平ならX方向、垂直ならY方向
        MirrorPoint(0) = StartPoint
        MirrorPoint(1) = StartPoint
        If MirrorFlag = MirrorType.Horizontal Then
            MirrorPoint(1).X += 1
        ElseIf MirrorFlag = MirrorType.Vertical Then
            MirrorPoint(1).Y += 1
        End If
        If SharedCellFlag Then
            ' The cell is made at the active scale with an identity matrix; rotation is applied
            ' only to the copies.
            StartSharedElement = MSapp.CreateSharedCellElement2(txtCellName.Text, StartPoint, MSapp.ActiveSettings.Scale, True, MSapp.Matrix3dIdentity)
        Else
            StartElement = MSapp.CreateCellElement2(txtCellName.Text, StartPoint, MSapp.ActiveSettings.Scale, True, MSapp.Matrix3dIdentity)
        End If
        ' From here the host calls Dynamics until the next data point.
        MSapp.CommandState.StartDynamics()
    End Sub

    ''' <summary>
    ''' Opens the PDF that sits in the application folder; any exception is shown as its full text.
    ''' </summary>
    Private Sub Main_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.HelpButtonClicked
        Try
            System.Diagnostics.Process.Start( _
                System.IO.Path.Combine(My.Application.Info.DirectoryPath, "Torisetsu.pdf"))
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The first cell whose name matches returns its IsShared value; a name that no entry matches
    ''' is handled as a shared cell.
    ''' </summary>
    Private Function IsSharedCell(ByVal cellName As String) As Boolean
        Dim cellInfo As MicroStationDGN.CellInformation
        Dim cellInfos As MicroStationDGN.CellInformationEnumerator
        cellInfos = MSapp.GetCellInformationEnumerator(True, True)
        While cellInfos.MoveNext
            cellInfo = cellInfos.Current
            If cellInfo.Name = cellName Then
                Return cellInfo.IsShared
            End If
        End While

        Return True
    End Function

    ''' <summary>
    ''' Text other than the two known items gives None; the text is saved so the next Load restores
    ''' it.
    ''' </summary>
    Private Sub cboMirror_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMirror.SelectedIndexChanged
        If cboMirror.Text = "水平" Then
            MirrorFlag = MirrorType.Horizontal
        ElseIf cboMirror.Text = "垂直" Then
            MirrorFlag = MirrorType.Vertical
        Else
            MirrorFlag = MirrorType.None
        End If

        My.Settings.MirrorType = cboMirror.Text
    End Sub

    Private Sub Main_Refresh(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave, Me.Activated
        Me.Refresh()

    End Sub

    Private Sub cmiRenkeiEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiRenkeiEnd.Click
        RenkeiEndFlag = cmiRenkeiEnd.Checked
        My.Settings.RenkeiEnd = cmiRenkeiEnd.Checked
    End Sub

    ''' <summary>
    ''' With chkAllScale unchecked, the three boxes are applied as typed; checked, this box's text
    ''' is copied to all three first. The Y and Z handlers below follow the same pattern.
    ''' </summary>
    Private Sub txtScaleX_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScaleX.Leave
        If chkAllScale.Checked = False Then
            SetScale()
        Else
            SetScale(txtScaleX.Text)
        End If

        If ChangeFlag Then
            LastScale = txtScaleX.Text
            ChangeFlag = False
        End If
    End Sub

    Private Sub txtScaleY_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScaleY.Leave
        If chkAllScale.Checked = False Then
            SetScale()
        Else
            SetScale(txtScaleY.Text)
        End If

        If ChangeFlag Then
            LastScale = txtScaleY.Text
            ChangeFlag = False
        End If
    End Sub

    Private Sub txtScaleZ_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScaleZ.Leave
        If chkAllScale.Checked = False Then
            SetScale()
        Else
            SetScale(txtScaleZ.Text)
        End If

        If ChangeFlag Then
            LastScale = txtScaleZ.Text
            ChangeFlag = False
        End If
    End Sub

    ''' <summary>
    ''' Makes the three boxes' numbers the host's active scale. Text that is not a number is not
    ''' applied; either way the boxes show the active scale again.
    ''' </summary>
    Private Sub SetScale()
        ' All three boxes must be numeric; CDbl then converts them. For example, X "2" becomes
        ' 2.0, and GetScale afterwards shows 2.000000.
        If IsNumeric(txtScaleX.Text) And IsNumeric(txtScaleY.Text) And IsNumeric(txtScaleZ.Text) Then
            Dim scale As MicroStationDGN.Point3d
            scale.X = CDbl(txtScaleX.Text)
            scale.Y = CDbl(txtScaleY.Text)
            scale.Z = CDbl(txtScaleZ.Text)
            MSapp.ActiveSettings.Scale = scale
        End If
        GetScale()
    End Sub

    ''' <summary>
    ''' Puts value into all three boxes, then applies them.
    ''' </summary>
    Private Sub SetScale(ByVal value As String)
        txtScaleX.Text = value
        txtScaleY.Text = value
        txtScaleZ.Text = value
        SetScale()
    End Sub

    ''' <summary>
    ''' The scale is applied only on Enter, but the LastScale check runs on every key, so it takes
    ''' the box text as it stands when the key goes down.
    ''' </summary>
    Private Sub txtScaleX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtScaleX.KeyDown
        If e.KeyCode = Keys.Enter Then
            If chkAllScale.Checked = False Then
                SetScale()
            Else
                SetScale(txtScaleX.Text)
            End If
        End If
        If ChangeFlag Then
            LastScale = txtScaleX.Text
            ChangeFlag = False
        End If

    End Sub

    Private Sub txtScaleY_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtScaleY.KeyDown
        If e.KeyCode = Keys.Enter Then
            If chkAllScale.Checked = False Then
                SetScale()
            Else
                SetScale(txtScaleY.Text)
            End If
        End If

        If ChangeFlag Then
            LastScale = txtScaleY.Text
            ChangeFlag = False
        End If

    End Sub

    Private Sub txtScaleZ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtScaleZ.KeyDown
        If e.KeyCode = Keys.Enter Then
            If chkAllScale.Checked = False Then
                SetScale()
            Else
                SetScale(txtScaleZ.Text)
            End If
        End If

        If ChangeFlag Then
            LastScale = txtScaleZ.Text
            ChangeFlag = False
        End If

    End Sub

    ''' <summary>
    ''' Only checking the box acts on the scale; unchecking it leaves the current scale unchanged.
    ''' </summary>
    Private Sub chkAllScale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllScale.CheckedChanged
        If chkAllScale.Checked Then
            SetScale(LastScale)
        End If
    End Sub

    Private Sub btnExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpand.Click
        My.Settings.OptionExpand = Not My.Settings.OptionExpand
        ExpandOption()
    End Sub

    ''' <summary>
    ''' Expanded, the form takes the saved size; collapsed, only its height is set to 90, and the
    ''' width stays as it was.
    ''' </summary>
    Private Sub ExpandOption()
        panelOption.Visible = My.Settings.OptionExpand
        If panelOption.Visible Then
            Me.Size = My.Settings.MainSize
        Else
            Me.Height = 90
        End If

    End Sub

    ''' <summary>
    ''' This also fires for text written by code, such as GetScale and SetScale(value), not only for
    ''' typing.
    ''' </summary>
    Private Sub txtScale_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScaleX.TextChanged, txtScaleY.TextChanged, txtScaleZ.TextChanged
        ChangeFlag = True
    End Sub
End Class
