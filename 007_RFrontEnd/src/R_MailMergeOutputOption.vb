Imports System.ComponentModel
Imports Telerik.WinControls.Enumerations

''' <summary>
''' The mail-merge counterpart of R_CrystalOption: the user picks the output (Generate, View or Print) with radio
''' buttons, and R_MailMergeClass reads it from R_OutputOption.
''' </summary>
Public Class R_MailMergeOutputOption
    Inherits UserControl

    ''' <summary>
    ''' This starts as View, matching the DefaultValue attribute. The designer treats View as the
    ''' default and writes no value for it.
    ''' </summary>
    Private _OutputOption As R_eMailMergeOutputOption = R_eMailMergeOutputOption.View
    ''' <summary>
    ''' Holds one radio button per enum value, keyed by that value. The setter uses it to switch on
    ''' the matching button.
    ''' </summary>
    Private ReadOnly _oButtons As New Dictionary(Of R_eMailMergeOutputOption, R_RadRadioButton)

    Public Sub New()
        Dim loPanel As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        ' Buttons appear in the enum's value order. Each Tag holds its option, so the toggle
        ' handler can map a button back to it.
        For Each leOption As R_eMailMergeOutputOption In [Enum].GetValues(GetType(R_eMailMergeOutputOption))
            Dim loButton As New R_RadRadioButton With {.Text = leOption.ToString(), .Tag = leOption}
            AddHandler loButton.ToggleStateChanged, AddressOf R_Option_ToggleStateChanged
            _oButtons.Add(leOption, loButton)
            loPanel.Controls.Add(loButton)
        Next
        Me.Controls.Add(loPanel)
        ' The handler is already attached, so switching View on here passes through it and stores
        ' the same value.
        _oButtons(_OutputOption).ToggleState = ToggleState.On
    End Sub

    <Category("Sollania FrontEnd Library"), DefaultValue(R_eMailMergeOutputOption.View)>
    Public Property R_OutputOption As R_eMailMergeOutputOption
        Get
            Return _OutputOption
        End Get
        Set(value As R_eMailMergeOutputOption)
            _OutputOption = value
            ' A value with no button in the dictionary throws KeyNotFoundException here. Otherwise
            ' the toggle handler stores the value again from the button's Tag.
            _oButtons(value).ToggleState = ToggleState.On
        End Set
    End Property

    Private Sub R_Option_ToggleStateChanged(sender As Object, args As Telerik.WinControls.UI.StateChangedEventArgs)
        ' Only the button being switched on writes the field; a button switching off is ignored.
        ' So R_OutputOption follows the last button switched on.
        If CType(sender, R_RadRadioButton).ToggleState = ToggleState.On Then
            _OutputOption = CType(CType(sender, R_RadRadioButton).Tag, R_eMailMergeOutputOption)
        End If
    End Sub
End Class
