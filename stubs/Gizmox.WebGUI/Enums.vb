' Stand-in for Visual WebGUI's enumerations (Gizmox.WebGUI.Forms): the values the program uses, numbered as in
' System.Windows.Forms where that enumeration has them, so they can be assigned to its properties; the web-only
' values (BorderStyle, ImageLayout) are converted where they reach a System.Windows.Forms property.
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    <Flags()>
    Public Enum AnchorStyles
        None = SWF.AnchorStyles.None
        Top = SWF.AnchorStyles.Top
        Bottom = SWF.AnchorStyles.Bottom
        Left = SWF.AnchorStyles.Left
        Right = SWF.AnchorStyles.Right
    End Enum

    Public Enum DockStyle
        None = SWF.DockStyle.None
        Top = SWF.DockStyle.Top
        Bottom = SWF.DockStyle.Bottom
        Left = SWF.DockStyle.Left
        Fill = SWF.DockStyle.Fill
    End Enum

    Public Enum FormBorderStyle
        None = SWF.FormBorderStyle.None
        FixedSingle = SWF.FormBorderStyle.FixedSingle
        Fixed3D = SWF.FormBorderStyle.Fixed3D
        Sizable = SWF.FormBorderStyle.Sizable
        FixedToolWindow = SWF.FormBorderStyle.FixedToolWindow
    End Enum

    Public Enum HorizontalAlignment
        Left = SWF.HorizontalAlignment.Left
        Right = SWF.HorizontalAlignment.Right
        Center = SWF.HorizontalAlignment.Center
    End Enum

    Public Enum ScrollBars
        Vertical = SWF.ScrollBars.Vertical
    End Enum

    Public Enum CheckState
        Checked = SWF.CheckState.Checked
    End Enum

    Public Enum ComboBoxStyle
        DropDownList = SWF.ComboBoxStyle.DropDownList
    End Enum

    Public Enum SelectionMode
        MultiExtended = SWF.SelectionMode.MultiExtended
    End Enum

    Public Enum SizeType
        Absolute = SWF.SizeType.Absolute
        Percent = SWF.SizeType.Percent
    End Enum

    Public Enum AutoValidate
        Inherit = SWF.AutoValidate.Inherit
    End Enum

    Public Enum DialogResult
        None = SWF.DialogResult.None
        OK = SWF.DialogResult.OK
        Cancel = SWF.DialogResult.Cancel
    End Enum

    Public Enum MessageBoxButtons
        OK = SWF.MessageBoxButtons.OK
    End Enum

    Public Enum MessageBoxIcon
        [Error] = SWF.MessageBoxIcon.Error
    End Enum

    ''' <summary>Border kinds; the web ones are drawn by the stand-in as plain lines.</summary>
    Public Enum BorderStyle
        None = SWF.BorderStyle.None
        FixedSingle = SWF.BorderStyle.FixedSingle
        Inset = 10
        DotNet
        Dotted
        Etched
        Clear
        Solid
    End Enum

    Public Enum ImageLayout
        None = SWF.ImageLayout.None
        Center = SWF.ImageLayout.Center
        Stretch = SWF.ImageLayout.Stretch
        BottomRight = 10
    End Enum

    ''' <summary>What a list column's cells hold (informative here: a cell shows whatever sub-item it has).</summary>
    Public Enum ListViewColumnType
        Control = 1
        CheckBox = 2
    End Enum

    Public Enum ExtendedHorizontalAlignment
        Left = 1
    End Enum

    Friend Module EnumConversions

        ''' <summary>Border lines are not drawn by Windows Forms (see Panel); a text box keeps a single line.</summary>
        Friend Function ToSwf(value As BorderStyle) As SWF.BorderStyle
            Select Case value
                Case BorderStyle.None, BorderStyle.Clear
                    Return SWF.BorderStyle.None
                Case Else
                    Return SWF.BorderStyle.FixedSingle
            End Select
        End Function

        Friend Function ToSwf(value As BorderStyle, color As BorderColor) As SWF.BorderStyle
            If color IsNot Nothing AndAlso color.Color.A = 0 AndAlso Not color.Color.IsEmpty Then Return SWF.BorderStyle.None
            Return ToSwf(value)
        End Function

        Friend Function ToSwf(value As ImageLayout) As SWF.ImageLayout
            If value = ImageLayout.BottomRight Then Return SWF.ImageLayout.None
            Return CType(value, SWF.ImageLayout)
        End Function

    End Module

End Namespace
