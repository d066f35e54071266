<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Main
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents Menu_Menu As System.Windows.Forms.MenuItem
    Friend WithEvents Button_Search As System.Windows.Forms.Button
    Friend WithEvents Edit_Search As System.Windows.Forms.TextBox
    Friend WithEvents Panel_Top As System.Windows.Forms.Panel
    Friend WithEvents Web As System.Windows.Forms.WebBrowser
    Friend WithEvents Panel_Bottom As System.Windows.Forms.Panel
    Friend WithEvents Label_Info As System.Windows.Forms.Label
    Friend WithEvents Picture_Left As System.Windows.Forms.PictureBox
    Friend WithEvents Picture_Right As System.Windows.Forms.PictureBox
    Friend WithEvents Menu_Dictionaries As System.Windows.Forms.MenuItem
    Friend WithEvents Menu_Blank As System.Windows.Forms.MenuItem
    Friend WithEvents Menu_Exit As System.Windows.Forms.MenuItem
    Friend WithEvents Menu_Dict As System.Windows.Forms.MenuItem
    Friend WithEvents Menu_Help As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Main))
        Me.MainMenu = New System.Windows.Forms.MainMenu()
        Me.Menu_Menu = New System.Windows.Forms.MenuItem()
        Me.Menu_Dictionaries = New System.Windows.Forms.MenuItem()
        Me.Menu_Dict = New System.Windows.Forms.MenuItem()
        Me.Menu_Blank = New System.Windows.Forms.MenuItem()
        Me.Menu_Exit = New System.Windows.Forms.MenuItem()
        Me.Button_Search = New System.Windows.Forms.Button()
        Me.Edit_Search = New System.Windows.Forms.TextBox()
        Me.Panel_Top = New System.Windows.Forms.Panel()
        Me.Web = New System.Windows.Forms.WebBrowser()
        Me.Panel_Bottom = New System.Windows.Forms.Panel()
        Me.Picture_Right = New System.Windows.Forms.PictureBox()
        Me.Picture_Left = New System.Windows.Forms.PictureBox()
        Me.Label_Info = New System.Windows.Forms.Label()
        Me.Menu_Help = New System.Windows.Forms.MenuItem()
        Me.Panel_Top.SuspendLayout()
        Me.Panel_Bottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.Add(Me.Menu_Menu)
        '
        'Menu_Menu
        '
        Me.Menu_Menu.MenuItems.Add(Me.Menu_Dictionaries)
        Me.Menu_Menu.MenuItems.Add(Me.Menu_Help)
        Me.Menu_Menu.MenuItems.Add(Me.Menu_Blank)
        Me.Menu_Menu.MenuItems.Add(Me.Menu_Exit)
        Me.Menu_Menu.Text = "Menu"
        '
        'Menu_Dictionaries
        '
        Me.Menu_Dictionaries.MenuItems.Add(Me.Menu_Dict)
        Me.Menu_Dictionaries.Text = "Dictionaries"
        '
        'Menu_Dict
        '
        Me.Menu_Dict.Text = "Not Visible"
        '
        'Menu_Blank
        '
        Me.Menu_Blank.Text = "-"
        '
        'Menu_Exit
        '
        Me.Menu_Exit.Text = "Exit"
        '
        'Button_Search
        '
        Me.Button_Search.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Search.Location = New System.Drawing.Point(208, 1)
        Me.Button_Search.Name = "Button_Search"
        Me.Button_Search.Size = New System.Drawing.Size(32, 21)
        Me.Button_Search.TabIndex = 4
        Me.Button_Search.Text = "Go"
        '
        'Edit_Search
        '
        Me.Edit_Search.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Edit_Search.Location = New System.Drawing.Point(0, 1)
        Me.Edit_Search.Name = "Edit_Search"
        Me.Edit_Search.Size = New System.Drawing.Size(206, 21)
        Me.Edit_Search.TabIndex = 1
        '
        'Panel_Top
        '
        Me.Panel_Top.Controls.Add(Me.Edit_Search)
        Me.Panel_Top.Controls.Add(Me.Button_Search)
        Me.Panel_Top.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Top.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Top.Name = "Panel_Top"
        Me.Panel_Top.Size = New System.Drawing.Size(240, 23)
        '
        'Web
        '
        Me.Web.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Web.Location = New System.Drawing.Point(0, 23)
        Me.Web.Name = "Web"
        Me.Web.Size = New System.Drawing.Size(240, 229)
        '
        'Panel_Bottom
        '
        Me.Panel_Bottom.Controls.Add(Me.Picture_Right)
        Me.Panel_Bottom.Controls.Add(Me.Picture_Left)
        Me.Panel_Bottom.Controls.Add(Me.Label_Info)
        Me.Panel_Bottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Bottom.Location = New System.Drawing.Point(0, 250)
        Me.Panel_Bottom.Name = "Panel_Bottom"
        Me.Panel_Bottom.Size = New System.Drawing.Size(240, 18)
        '
        'Picture_Right
        '
        Me.Picture_Right.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Picture_Right.Image = CType(resources.GetObject("Picture_Right.Image"), System.Drawing.Image)
        Me.Picture_Right.Location = New System.Drawing.Point(216, 0)
        Me.Picture_Right.Name = "Picture_Right"
        Me.Picture_Right.Size = New System.Drawing.Size(24, 18)
        Me.Picture_Right.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Picture_Right.Visible = False
        '
        'Picture_Left
        '
        Me.Picture_Left.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Picture_Left.Image = CType(resources.GetObject("Picture_Left.Image"), System.Drawing.Image)
        Me.Picture_Left.Location = New System.Drawing.Point(0, 0)
        Me.Picture_Left.Name = "Picture_Left"
        Me.Picture_Left.Size = New System.Drawing.Size(24, 18)
        Me.Picture_Left.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Picture_Left.Visible = False
        '
        'Label_Info
        '
        Me.Label_Info.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Info.Location = New System.Drawing.Point(25, 2)
        Me.Label_Info.Name = "Label_Info"
        Me.Label_Info.Size = New System.Drawing.Size(190, 16)
        Me.Label_Info.Text = "Pocket Dictionary"
        Me.Label_Info.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Menu_Help
        '
        Me.Menu_Help.Text = "Help"
        '
        'Form_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.Panel_Bottom)
        Me.Controls.Add(Me.Web)
        Me.Controls.Add(Me.Panel_Top)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu
        Me.Name = "Form_Main"
        Me.Text = "Pocket Dictionary"
        Me.Panel_Top.ResumeLayout(False)
        Me.Panel_Bottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
