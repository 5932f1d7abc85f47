<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SimConnect
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SimConnect))
        Me.Timer_load = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Plane_icon_anim = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_восстановление_соединения_с_симом = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_План_полета = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Timer_Plane_icon_anim
        '
        Me.Timer_Plane_icon_anim.Enabled = True
        Me.Timer_Plane_icon_anim.Interval = 1000
        '
        'Timer_восстановление_соединения_с_симом
        '
        Me.Timer_восстановление_соединения_с_симом.Enabled = True
        Me.Timer_восстановление_соединения_с_симом.Interval = 5000
        '
        'Timer_План_полета
        '
        Me.Timer_План_полета.Interval = 1000
        '
        'SimConnect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(164, 32)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SimConnect"
        Me.ShowInTaskbar = False
        Me.Text = "SimConnect"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer_load As System.Windows.Forms.Timer
    Friend WithEvents Timer_Plane_icon_anim As System.Windows.Forms.Timer
    Friend WithEvents Timer_восстановление_соединения_с_симом As System.Windows.Forms.Timer
    Friend WithEvents Timer_План_полета As System.Windows.Forms.Timer
End Class
