' Maps the R_ServiceUrlSection configuration block onto typed classes. The section holds two keyed
' collections: per-service entries keyed by ServiceName and per-module entries keyed by ModulId,
' each naming a ServiceUrlConfigName. The configuration system builds elements through
' CreateNewElement and files each under the key GetElementKey returns, and the string indexers
' look entries up by that same key, which is how R_GetURLConfigName reads them.
Imports System.Configuration

Public Class R_ServiceUrlSection
    Inherits ConfigurationSection

    <ConfigurationProperty("R_ServiceUrlExceptionConfigs")>
    Public ReadOnly Property R_ServiceUrlExceptionConfigs() As R_ServiceUrlExceptionCollection
        Get
            Return DirectCast(Me("R_ServiceUrlExceptionConfigs"), R_ServiceUrlExceptionCollection)
        End Get
    End Property

    <ConfigurationProperty("R_ServiceUrlMapConfigs")>
    Public ReadOnly Property R_ServiceUrlMapConfigs() As R_ServiceUrlMapCollection
        Get
            Return DirectCast(Me("R_ServiceUrlMapConfigs"), R_ServiceUrlMapCollection)
        End Get
    End Property

End Class

Public Class R_ServiceUrlExceptionCollection
    Inherits ConfigurationElementCollection

    Default Public Overloads Property Item(pnIndex As Integer) As R_ServiceUrlException
        Get
            Return DirectCast(BaseGet(pnIndex), R_ServiceUrlException)
        End Get
        Set(ByVal value As R_ServiceUrlException)
            ' Replaces in place: an element already at the index is removed and the new one
            ' inserted at that same index.
            If Not BaseGet(pnIndex) Is Nothing Then
                BaseRemoveAt(pnIndex)
            End If

            BaseAdd(pnIndex, value)
        End Set
    End Property

    Default Public Overloads Property Item(pcKey As String) As R_ServiceUrlException
        Get
            ' BaseGet gives Nothing for an unknown key, which is the result R_GetURLConfigName
            ' tests for.
            Return DirectCast(BaseGet(pcKey), R_ServiceUrlException)
        End Get
        Set(ByVal value As R_ServiceUrlException)
            ' The key only picks what to remove; BaseAdd files the new element under its own
            ' ServiceName via GetElementKey, so assigning an element named "Y" to Item("X") drops
            ' "X" and adds "Y".
            If Not BaseGet(pcKey) Is Nothing Then
                BaseRemove(pcKey)
            End If

            BaseAdd(value)
        End Set
    End Property

    Protected Overrides Function CreateNewElement() As ConfigurationElement
        Return New R_ServiceUrlException()
    End Function

    Protected Overrides Function GetElementKey(element As ConfigurationElement) As Object
        ' Keys come from the trimmed ServiceName, so an entry written as " AB " is found under
        ' "AB".
        Return (DirectCast(element, R_ServiceUrlException)).ServiceName
    End Function
End Class

Public Class R_ServiceUrlException
    Inherits ConfigurationElement

    ''' <summary>
    ''' IsRequired makes loading fail when the attribute is missing; the getter trims surrounding
    ''' spaces from what is read.
    ''' </summary>
    <ConfigurationProperty("ServiceName", IsRequired:=True)>
    Public ReadOnly Property ServiceName() As String
        Get
            Return CStr(Me("ServiceName")).Trim
        End Get
    End Property

    <ConfigurationProperty("ServiceUrlConfigName", IsRequired:=True)>
    Public ReadOnly Property ServiceUrlConfigName() As String
        Get
            Return CStr(Me("ServiceUrlConfigName")).Trim
        End Get
    End Property

End Class

Public Class R_ServiceUrlMapCollection
    Inherits ConfigurationElementCollection

    Default Public Overloads Property Item(pnIndex As Integer) As R_ServiceUrlMap
        Get
            Return DirectCast(BaseGet(pnIndex), R_ServiceUrlMap)
        End Get
        Set(ByVal value As R_ServiceUrlMap)
            If Not BaseGet(pnIndex) Is Nothing Then
                BaseRemoveAt(pnIndex)
            End If

            BaseAdd(pnIndex, value)
        End Set
    End Property

    Default Public Overloads Property Item(pcKey As String) As R_ServiceUrlMap
        Get
            Return DirectCast(BaseGet(pcKey), R_ServiceUrlMap)
        End Get
        Set(ByVal value As R_ServiceUrlMap)
            ' Same key rule as the service collection: the new element is filed under its own
            ' ModulId, not under pcKey.
            If Not BaseGet(pcKey) Is Nothing Then
                BaseRemove(pcKey)
            End If

            BaseAdd(value)
        End Set
    End Property

    Protected Overrides Function CreateNewElement() As ConfigurationElement
        Return New R_ServiceUrlMap()
    End Function

    Protected Overrides Function GetElementKey(element As ConfigurationElement) As Object
        ' R_GetURLConfigName looks these keys up with the first two characters of a service name,
        ' so only two-character ModulId values can match there.
        Return (DirectCast(element, R_ServiceUrlMap)).ModulId
    End Function

End Class

Public Class R_ServiceUrlMap
    Inherits ConfigurationElement

    <ConfigurationProperty("ModulId", IsRequired:=True)>
    Public ReadOnly Property ModulId() As String
        Get
            Return CStr(Me("ModulId")).Trim
        End Get
    End Property

    <ConfigurationProperty("ServiceUrlConfigName", IsRequired:=True)>
    Public ReadOnly Property ServiceUrlConfigName() As String
        Get
            Return CStr(Me("ServiceUrlConfigName")).Trim
        End Get
    End Property

End Class
