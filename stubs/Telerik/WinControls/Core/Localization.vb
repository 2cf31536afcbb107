' Stand-in for the localization providers of the third-party WinForms UI library that R_FrontEnd is built on
' (namespaces Telerik.WinControls.Localization and Telerik.WinControls).
Namespace Telerik.WinControls.Localization

    ''' <summary>
    ''' Base of the text providers of one kind (T). Controls read each text through
    ''' CurrentProvider.GetLocalizedString(id); an application installs its own subclass as CurrentProvider.
    ''' </summary>
    Public MustInherit Class LocalizationProvider(Of T As {LocalizationProvider(Of T), New})
        Private Shared _CurrentProvider As T

        ''' <summary>Raised after CurrentProvider was replaced, so controls can read their texts again.</summary>
        Public Shared Event CurrentProviderChanged As EventHandler

        ''' <summary>The installed provider; a new T until one is installed.</summary>
        Public Shared Property CurrentProvider As T
            Get
                If _CurrentProvider Is Nothing Then _CurrentProvider = New T()
                Return _CurrentProvider
            End Get
            Set(value As T)
                _CurrentProvider = value
                RaiseEvent CurrentProviderChanged(Nothing, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>The text for id; this base returns the id itself, so an id doubles as its default text.</summary>
        Public Overridable Function GetLocalizedString(id As String) As String
            Return id
        End Function
    End Class

End Namespace

Namespace Telerik.WinControls

    ''' <summary>Texts of the message box (button captions and the like).</summary>
    Public Class RadMessageLocalizationProvider
        Inherits Localization.LocalizationProvider(Of RadMessageLocalizationProvider)
    End Class

End Namespace
