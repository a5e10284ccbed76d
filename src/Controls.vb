''' <summary>The main window's tab control of sources and files.</summary>
Friend Class FileExplorerControl
    Inherits TabControl
End Class

''' <summary>The list of a folder's files.</summary>
Friend Class DetailsPanel
    Inherits ListView
End Class

''' <summary>A masked text box with the value it stands for when empty, and its decimals.</summary>
Friend Class MaskedTextInput
    Inherits MaskedTextBox
    Friend Property NullValue As Object
    Friend Property Precision As Integer
End Class

''' <summary>A size entry: a number and its unit.</summary>
Friend Class NumberBox
    Inherits UserControl
    Friend ReadOnly ValueTextBox As New TextBox With {.Dock = DockStyle.Fill}
    Friend ReadOnly UnitBox As New ComboBox With {.Dock = DockStyle.Right, .Width = 60, .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend ReadOnly ErrorProvider As New ErrorProvider()

    Friend Sub New()
        UnitBox.Items.AddRange(New Object() {"B", "KB", "MB", "GB"})
        Controls.Add(ValueTextBox)
        Controls.Add(UnitBox)
        Reset()
    End Sub

    Friend Sub Reset()
        ValueTextBox.Text = "0"
        UnitBox.SelectedIndex = 1
        ErrorProvider.SetError(Me, String.Empty)
    End Sub

    ''' <summary>The size in bytes; text that is no whole number sets the error and gives 0.</summary>
    Friend Function GetBytes() As Long
        Dim value As Long
        If Not Long.TryParse(ValueTextBox.Text.Trim, value) OrElse value < 0 Then
            ErrorProvider.SetError(Me, "Not a size")
            Return 0
        End If
        ErrorProvider.SetError(Me, String.Empty)
        Return value * CLng(1024 ^ Math.Max(0, UnitBox.SelectedIndex))
    End Function
End Class
