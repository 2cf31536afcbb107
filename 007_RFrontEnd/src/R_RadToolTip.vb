' Wraps the Telerik tooltip unchanged, reusing its toolbox bitmap and passing each of its three
' constructors straight to the matching base constructor.
Imports System.ComponentModel
Imports Telerik.WinControls

<ToolboxBitmap(GetType(RadToolTip))>
Public Class R_RadToolTip
    Inherits RadToolTip

    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(ByVal poComponent As System.ComponentModel.IContainer)
        MyBase.New(poComponent)

    End Sub

    Public Sub New(ByVal poRoot As RootRadElement)
        MyBase.New(poRoot)

    End Sub

End Class
