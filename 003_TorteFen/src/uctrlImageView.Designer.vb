Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctrlImageView
    Inherits System.Windows.Forms.UserControl

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New TorteFen.uctrlPanel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolZoomAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolZoomNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolRotate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(150, 150)
        Me.Panel1.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolZoomAll, Me.ToolZoomNormal, Me.ToolRotate})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(147, 70)
        '
        'ToolZoomAll
        '
        Me.ToolZoomAll.Name = "ToolZoomAll"
        Me.ToolZoomAll.Size = New System.Drawing.Size(152, 22)
        Me.ToolZoomAll.Text = "ZoomAll"
        '
        'ToolZoomNormal
        '
        Me.ToolZoomNormal.Name = "ToolZoomNormal"
        Me.ToolZoomNormal.Size = New System.Drawing.Size(152, 22)
        Me.ToolZoomNormal.Text = "ZoomNormal"
        '
        'ToolRotate
        '
        Me.ToolRotate.Name = "ToolRotate"
        Me.ToolRotate.Size = New System.Drawing.Size(152, 22)
        Me.ToolRotate.Text = "Rotate"
        '
        'uctrlImageView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Name = "uctrlImageView"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolZoomAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolZoomNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolRotate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As TorteFen.uctrlPanel
End Class
