Imports TextDecoder
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class RoomSearchForm
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer
    Private MainMenu1 As System.Windows.Forms.MainMenu

    Friend WithEvents InputKeyboard As Microsoft.WindowsCE.Forms.InputPanel

    'ПРИМЕЧАНИЕ: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.InputKeyboard = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.PaneListOptions = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CmbNum = New System.Windows.Forms.ComboBox()
        Me.TextNums = New System.Windows.Forms.TextBox()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.RoomParamName = New System.Windows.Forms.Label()
        Me.RoomParams = New System.Windows.Forms.TextBox()
        Me.PaneListOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'PaneListOptions
        '
        Me.PaneListOptions.Controls.Add(Me.Label1)
        Me.PaneListOptions.Controls.Add(Me.CmbNum)
        Me.PaneListOptions.Controls.Add(Me.TextNums)
        Me.PaneListOptions.Controls.Add(Me.Cancel)
        Me.PaneListOptions.Controls.Add(Me.OkButton)
        Me.PaneListOptions.Controls.Add(Me.RoomParamName)
        Me.PaneListOptions.Controls.Add(Me.RoomParams)
        Me.PaneListOptions.Location = New System.Drawing.Point(3, 3)
        Me.PaneListOptions.Name = StringDecoder.da("UABhAG4AZQBMAGkAcwB0AE8AcAB0AGkAbwBuAHMA")
        Me.PaneListOptions.Size = New System.Drawing.Size(234, 250)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font(StringDecoder.da("TQBpAGMAcgBvAHMAbwBmAHQAIABTAGEAbgBzACAAUwBlAHIAaQBmAA=="), 8.25!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(2, 72)
        Me.Label1.Name = StringDecoder.da("TABhAGIAZQBsADEA")
        Me.Label1.Size = New System.Drawing.Size(218, 56)
        Me.Label1.Text = StringDecoder.da("RQBuAHQAZQByACAAYQBuACAAYQBwAHAAcgBvAHgAaQBtAGEAdABlACAAbgB1AG0AYgBlAHIAIABvAGYAIAB1AHMAZQByAHMAIABiAGUAdAB3AGUAZQBuACAAdABoAGUAIABzAHAAZQBjAGkAZgBpAGUAZAAgAG0AaQBuAGkAbQB1AG0AIABhAG4AZAAgAG0AYQB4AGkAbQB1AG0AIAB3AGgAaQBjAGgAIAB3AGkAbABsACAAYgBlACAAdQBzAGUAZAAgAHQAbwAgAGwAaQBtAGkAdAAgAHkAbwB1AHIAIABzAGUAYQByAGMAaAAgAG8AZgAgAHIAbwBvAG0AcwAuAA==")
        '
        'CmbNum
        '
        Me.CmbNum.Items.Add(StringDecoder.da("RwByAGUAYQB0AGUAcgAgAHQAaABhAG4A"))
        Me.CmbNum.Items.Add(StringDecoder.da("TABvAHcAZQByACAAdABoAGEAbgA="))
        Me.CmbNum.Location = New System.Drawing.Point(1, 128)
        Me.CmbNum.Name = StringDecoder.da("")
        Me.CmbNum.Size = New System.Drawing.Size(117, 22)
        Me.CmbNum.TabIndex = 43
        '
        'TextNums
        '
        Me.TextNums.Location = New System.Drawing.Point(127, 128)
        Me.TextNums.Name = StringDecoder.da("")
        Me.TextNums.Size = New System.Drawing.Size(92, 21)
        Me.TextNums.TabIndex = 42
        Me.TextNums.Text = StringDecoder.da("MQAwADAA")
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(128, 159)
        Me.Cancel.Name = StringDecoder.da("")
        Me.Cancel.Size = New System.Drawing.Size(92, 23)
        Me.Cancel.TabIndex = 41
        Me.Cancel.Text = StringDecoder.da("JgBDAGEAbgBjAGUAbAA=")
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(27, 159)
        Me.OkButton.Name = StringDecoder.da("TwBLAA==")
        Me.OkButton.Size = New System.Drawing.Size(92, 23)
        Me.OkButton.TabIndex = 40
        Me.OkButton.Text = StringDecoder.da("JgBTAHQAYQByAHQA")
        '
        'RoomParamName
        '
        Me.RoomParamName.Font = New System.Drawing.Font(StringDecoder.da("TQBpAGMAcgBvAHMAbwBmAHQAIABTAGEAbgBzACAAUwBlAHIAaQBmAA=="), 8.25!, System.Drawing.FontStyle.Regular)
        Me.RoomParamName.Location = New System.Drawing.Point(2, 6)
        Me.RoomParamName.Name = StringDecoder.da("UgBvAG8AbQBQAGEAcgBhAG0ATgBhAG0AZQA=")
        Me.RoomParamName.Size = New System.Drawing.Size(218, 28)
        Me.RoomParamName.Text = StringDecoder.da("RQBuAHQAZQByACAAawBlAHkAdwBvAHIAZAAgAGkAbgAgAG8AcgBkAGUAcgAgAHQAbwAgAGYAaQBuAGQAIAByAG8AbwBtAHMAIAB0AGgAYQB0ACAAYwBvAG4AdABhAGkAbgAgAHQAaABpAHMAIABrAGUAeQB3AG8AcgBkACAAYQBzACAAdABpAHQAbABlAC4A")
        '
        'RoomParams
        '
        Me.RoomParams.Location = New System.Drawing.Point(1, 37)
        Me.RoomParams.Name = StringDecoder.da("UgBvAG8AbQBQAGEAcgBhAG0AcwA=")
        Me.RoomParams.Size = New System.Drawing.Size(218, 21)
        Me.RoomParams.TabIndex = 39
        '
        'RoomSearchForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.PaneListOptions)
        Me.Menu = Me.MainMenu1
        Me.Name = StringDecoder.da("RgByAG0ATABpAHMAdABPAHAAdABpAG8AbgBzAA==")
        Me.Text = StringDecoder.da("UwBlAGEAcgBjAGgAIABSAG8AbwBtAHMA")
        Me.PaneListOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PaneListOptions As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CmbNum As System.Windows.Forms.ComboBox
    Friend WithEvents TextNums As System.Windows.Forms.TextBox
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents RoomParamName As System.Windows.Forms.Label
    Friend WithEvents RoomParams As System.Windows.Forms.TextBox

End Class
