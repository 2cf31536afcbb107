' Stand-in for the element property system of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls): registered properties, per-object values, default overrides and bindings.
Namespace Telerik.WinControls

    ''' <summary>A property registered for elements; values are kept in each RadObject's property bag.</summary>
    Public NotInheritable Class RadProperty
        Public ReadOnly Property Name As String
        Public ReadOnly Property DefaultMetadata As RadElementPropertyMetadata

        Private Sub New(pcName As String, poMetadata As RadElementPropertyMetadata)
            Name = pcName
            DefaultMetadata = poMetadata
        End Sub

        Public Shared Function Register(pcName As String, poType As Type, poOwnerType As Type, poMetadata As RadElementPropertyMetadata) As RadProperty
            ' A value type with no default (or no metadata) defaults to its zero value.
            Dim loDefault As Object = If(poMetadata Is Nothing, Nothing, poMetadata.DefaultValue)
            If loDefault Is Nothing AndAlso poType.IsValueType Then loDefault = Activator.CreateInstance(poType)
            Return New RadProperty(pcName, New RadElementPropertyMetadata(loDefault))
        End Function
    End Class

    ''' <summary>Metadata of a registered property: its default value.</summary>
    Public Class RadElementPropertyMetadata
        Public ReadOnly Property DefaultValue As Object

        Public Sub New(poDefaultValue As Object)
            DefaultValue = poDefaultValue
        End Sub
    End Class

    ''' <summary>Data of a property change: the property and its effective value before and after.</summary>
    Public Class RadPropertyChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property [Property] As RadProperty
        Public ReadOnly Property OldValue As Object
        Public ReadOnly Property NewValue As Object

        Public Sub New(poProperty As RadProperty, poOldValue As Object, poNewValue As Object)
            [Property] = poProperty
            OldValue = poOldValue
            NewValue = poNewValue
        End Sub
    End Class

    Public Delegate Sub RadPropertyChangedEventHandler(sender As Object, e As RadPropertyChangedEventArgs)

    ''' <summary>
    ''' An object with a property bag. The effective value of a property is, in this order: the bound source's value,
    ''' the local value, the default override, the registered default (see GetDefaultValue).
    ''' Every change of an effective value goes through OnPropertyChanged, also for objects bound to this one.
    ''' </summary>
    Public Class RadObject
        Implements IDisposable

        ''' <summary>One binding: Target.TargetProperty shows Source.SourceProperty.</summary>
        Private NotInheritable Class PropertyBinding
            Public Target As RadObject
            Public TargetProperty As RadProperty
            Public Source As RadObject
            Public SourceProperty As RadProperty
            Public Options As PropertyBindingOptions
        End Class

        Private ReadOnly _Values As New Dictionary(Of RadProperty, Object)
        Private ReadOnly _DefaultOverrides As New Dictionary(Of RadProperty, Object)
        Private ReadOnly _Bindings As New Dictionary(Of RadProperty, PropertyBinding)
        Private ReadOnly _BoundTargets As New List(Of PropertyBinding)

        ''' <summary>Raised after the effective value of a property changed.</summary>
        Public Event RadPropertyChanged As RadPropertyChangedEventHandler

        Private _IsDisposed As Boolean

#Region "Values"
        Public Function GetValue(poProperty As RadProperty) As Object
            Dim loBinding As PropertyBinding = Nothing
            If _Bindings.TryGetValue(poProperty, loBinding) Then Return loBinding.Source.GetValue(loBinding.SourceProperty)
            Dim loValue As Object = Nothing
            If _Values.TryGetValue(poProperty, loValue) Then Return loValue
            If _DefaultOverrides.TryGetValue(poProperty, loValue) Then Return loValue
            Return GetDefaultValue(poProperty)
        End Function

        ''' <summary>
        ''' The value a property has when nothing is set. Elements override this to inherit values from their parent.
        ''' </summary>
        Protected Overridable Function GetDefaultValue(poProperty As RadProperty) As Object
            Return poProperty.DefaultMetadata.DefaultValue
        End Function

        ''' <summary>
        ''' Sets the local value. On a two-way bound property the value goes to the binding source.
        ''' </summary>
        Public Sub SetValue(poProperty As RadProperty, poValue As Object)
            Dim loBinding As PropertyBinding = Nothing
            If _Bindings.TryGetValue(poProperty, loBinding) AndAlso (loBinding.Options And PropertyBindingOptions.TwoWay) <> 0 Then
                loBinding.Source.SetValue(loBinding.SourceProperty, poValue)
                Return
            End If
            Dim loOld As Object = GetValue(poProperty)
            _Values(poProperty) = poValue
            NotifyChange(poProperty, loOld)
        End Sub

        ''' <summary>
        ''' Clears the local value (ValueResetFlags.Local) and/or the binding (ValueResetFlags.Binding).
        ''' </summary>
        Public Sub ResetValue(poProperty As RadProperty, Optional peFlags As ValueResetFlags = ValueResetFlags.Local)
            If (peFlags And ValueResetFlags.Binding) <> 0 Then UnbindProperty(poProperty)
            If (peFlags And ValueResetFlags.Local) <> 0 AndAlso _Values.ContainsKey(poProperty) Then
                Dim loOld As Object = GetValue(poProperty)
                _Values.Remove(poProperty)
                NotifyChange(poProperty, loOld)
            End If
        End Sub

        ''' <summary>
        ''' Replaces the default value of a property on this object only.
        ''' </summary>
        Public Sub SetDefaultValueOverride(poProperty As RadProperty, poValue As Object)
            Dim loOld As Object = GetValue(poProperty)
            _DefaultOverrides(poProperty) = poValue
            NotifyChange(poProperty, loOld)
        End Sub
#End Region

#Region "Bindings"
        ''' <summary>
        ''' Makes poProperty of this object show poSourceProperty of poSource. Changes of the source are reported
        ''' here as changes of poProperty; with PropertyBindingOptions.TwoWay, setting poProperty sets the source.
        ''' </summary>
        Public Sub BindProperty(poProperty As RadProperty, poSource As RadObject, poSourceProperty As RadProperty, peOptions As PropertyBindingOptions)
            UnbindProperty(poProperty)
            Dim loOld As Object = GetValue(poProperty)
            Dim loBinding As New PropertyBinding With {.Target = Me, .TargetProperty = poProperty, .Source = poSource,
                                                        .SourceProperty = poSourceProperty, .Options = peOptions}
            _Bindings(poProperty) = loBinding
            poSource._BoundTargets.Add(loBinding)
            NotifyChange(poProperty, loOld)
        End Sub

        Public Sub UnbindProperty(poProperty As RadProperty)
            Dim loBinding As PropertyBinding = Nothing
            If Not _Bindings.TryGetValue(poProperty, loBinding) Then Return
            Dim loOld As Object = GetValue(poProperty)
            _Bindings.Remove(poProperty)
            loBinding.Source._BoundTargets.Remove(loBinding)
            NotifyChange(poProperty, loOld)
        End Sub
#End Region

#Region "Notification"
        Private Sub NotifyChange(poProperty As RadProperty, poOld As Object)
            Dim loNew As Object = GetValue(poProperty)
            If Not Object.Equals(poOld, loNew) Then OnPropertyChanged(New RadPropertyChangedEventArgs(poProperty, poOld, loNew))
        End Sub

        ''' <summary>
        ''' Raises RadPropertyChanged and reports the change to the objects bound to this property.
        ''' Override it to map a property onto a WinForms control or to repaint.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(e As RadPropertyChangedEventArgs)
            RaiseEvent RadPropertyChanged(Me, e)
            For Each loBinding As PropertyBinding In _BoundTargets.ToArray()
                If loBinding.SourceProperty Is e.Property Then
                    loBinding.Target.OnPropertyChanged(New RadPropertyChangedEventArgs(loBinding.TargetProperty, e.OldValue, e.NewValue))
                End If
            Next
        End Sub
#End Region

#Region "Dispose"
        Public Sub Dispose() Implements IDisposable.Dispose
            If _IsDisposed Then Return
            _IsDisposed = True
            DisposeManagedResources()
        End Sub

        ''' <summary>
        ''' Releases what the object holds: here its bindings in both directions.
        ''' </summary>
        Protected Overridable Sub DisposeManagedResources()
            For Each loProperty As RadProperty In _Bindings.Keys.ToArray()
                UnbindProperty(loProperty)
            Next
            For Each loBinding As PropertyBinding In _BoundTargets.ToArray()
                loBinding.Target.UnbindProperty(loBinding.TargetProperty)
            Next
        End Sub
#End Region
    End Class

End Namespace
