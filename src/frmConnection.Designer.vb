<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmConnection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.panArea = New Infragistics.Win.Misc.UltraPanel
        Me.btnTest = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.BtnApply = New Infragistics.Win.Misc.UltraButton
        Me.GrdIPList = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.panArea.ClientArea.SuspendLayout()
        Me.panArea.SuspendLayout()
        CType(Me.GrdIPList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panArea
        '
        Appearance1.BackColor = System.Drawing.Color.White
        Me.panArea.Appearance = Appearance1
        '
        'panArea.ClientArea
        '
        Me.panArea.ClientArea.Controls.Add(Me.btnTest)
        Me.panArea.ClientArea.Controls.Add(Me.btnCancel)
        Me.panArea.ClientArea.Controls.Add(Me.BtnApply)
        Me.panArea.ClientArea.Controls.Add(Me.GrdIPList)
        Me.panArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panArea.Location = New System.Drawing.Point(0, 0)
        Me.panArea.Name = "panArea"
        Me.panArea.Size = New System.Drawing.Size(523, 394)
        Me.panArea.TabIndex = 0
        Me.panArea.UseFlatMode = Infragistics.Win.DefaultableBoolean.True
        '
        'btnTest
        '
        Me.btnTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTest.Location = New System.Drawing.Point(12, 361)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(97, 23)
        Me.btnTest.TabIndex = 1
        Me.btnTest.Text = "&Test connection"
        Me.btnTest.UseFlatMode = Infragistics.Win.DefaultableBoolean.True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(437, 361)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseFlatMode = Infragistics.Win.DefaultableBoolean.True
        '
        'BtnApply
        '
        Me.BtnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnApply.Location = New System.Drawing.Point(356, 361)
        Me.BtnApply.Name = "BtnApply"
        Me.BtnApply.Size = New System.Drawing.Size(75, 23)
        Me.BtnApply.TabIndex = 2
        Me.BtnApply.Text = "&Apply"
        Me.BtnApply.UseFlatMode = Infragistics.Win.DefaultableBoolean.True
        '
        'GrdIPList
        '
        Me.GrdIPList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance2.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.GrdIPList.DisplayLayout.Appearance = Appearance2
        Me.GrdIPList.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.GrdIPList.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False
        Appearance3.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance3.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance3.BorderColor = System.Drawing.SystemColors.Window
        Me.GrdIPList.DisplayLayout.GroupByBox.Appearance = Appearance3
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.GrdIPList.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance4
        Me.GrdIPList.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance5.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance5.BackColor2 = System.Drawing.SystemColors.Control
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance5.ForeColor = System.Drawing.SystemColors.GrayText
        Me.GrdIPList.DisplayLayout.GroupByBox.PromptAppearance = Appearance5
        Me.GrdIPList.DisplayLayout.MaxColScrollRegions = 1
        Me.GrdIPList.DisplayLayout.MaxRowScrollRegions = 1
        Appearance6.BackColor = System.Drawing.SystemColors.Window
        Appearance6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GrdIPList.DisplayLayout.Override.ActiveCellAppearance = Appearance6
        Appearance10.BackColor = System.Drawing.SystemColors.Highlight
        Appearance10.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.GrdIPList.DisplayLayout.Override.ActiveRowAppearance = Appearance10
        Me.GrdIPList.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.GrdIPList.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Me.GrdIPList.DisplayLayout.Override.CardAreaAppearance = Appearance11
        Appearance9.BorderColor = System.Drawing.Color.Silver
        Appearance9.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.GrdIPList.DisplayLayout.Override.CellAppearance = Appearance9
        Me.GrdIPList.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.GrdIPList.DisplayLayout.Override.CellPadding = 0
        Appearance7.BackColor = System.Drawing.SystemColors.Control
        Appearance7.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance7.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance7.BorderColor = System.Drawing.SystemColors.Window
        Me.GrdIPList.DisplayLayout.Override.GroupByRowAppearance = Appearance7
        Appearance12.TextHAlignAsString = "Left"
        Me.GrdIPList.DisplayLayout.Override.HeaderAppearance = Appearance12
        Me.GrdIPList.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.GrdIPList.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance8.BackColor = System.Drawing.SystemColors.Window
        Appearance8.BorderColor = System.Drawing.Color.Silver
        Me.GrdIPList.DisplayLayout.Override.RowAppearance = Appearance8
        Me.GrdIPList.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance13.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GrdIPList.DisplayLayout.Override.TemplateAddRowAppearance = Appearance13
        Me.GrdIPList.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.GrdIPList.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.GrdIPList.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.GrdIPList.Location = New System.Drawing.Point(0, 0)
        Me.GrdIPList.Name = "GrdIPList"
        Me.GrdIPList.Size = New System.Drawing.Size(523, 350)
        Me.GrdIPList.TabIndex = 0
        Me.GrdIPList.Text = "UltraGrid1"
        Me.GrdIPList.UseFlatMode = Infragistics.Win.DefaultableBoolean.True
        '
        'FrmConnection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(523, 394)
        Me.ControlBox = False
        Me.Controls.Add(Me.panArea)
        Me.KeyPreview = True
        Me.Name = "FrmConnection"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AlreLin Remote Connection"
        Me.TopMost = True
        Me.panArea.ClientArea.ResumeLayout(False)
        Me.panArea.ResumeLayout(False)
        CType(Me.GrdIPList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panArea As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents BtnApply As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GrdIPList As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnTest As Infragistics.Win.Misc.UltraButton

End Class
