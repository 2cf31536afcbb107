' Subclasses supply the logger, parameters and hook bodies; the public RunIt and SaveAsFile each
' call an overridable hook between debug log lines.
Imports R_Common

Public MustInherit Class R_CrystalAssemblyBase

    Protected MustOverride ReadOnly Property GetLog As R_LoggerBase
    Public MustOverride Sub SetParameters(ParamArray pcParameters() As String)

    Public Sub RunIt()
        ' With no logger, logging is skipped but the hook still runs.
        If GetLog IsNot Nothing Then
            GetLog.Debug("Start RunIt")
        End If

        OnRunIt()

        If GetLog IsNot Nothing Then
            GetLog.Debug("Finish RunIt")
        End If
    End Sub

    Public Sub SaveAsFile(pcFullFileName As String)
        If GetLog IsNot Nothing Then
            GetLog.Debug("Start SaveAsCrystal")
        End If

        OnSaveAsFile(pcFullFileName)

        If GetLog IsNot Nothing Then
            GetLog.Debug("Finish SaveAsCrystal")
        End If
    End Sub

    Protected Friend Overridable Sub OnRunIt()

    End Sub

    ''' <summary>
    ''' Empty by default, so SaveAsFile only logs unless this is overridden.
    ''' </summary>
    Protected Friend Overridable Sub OnSaveAsFile(pcFullFileName As String)

    End Sub
End Class
