' Bundles client and store identifiers with an integration config info payload into one object.
Imports System.Text.Json.Serialization

Public Class UberEatsUpdateIntegrationConfigInfoWrapper
    Public Property ClientId As String
    Public Property StoreId As String
    Public Property Info As UberEatsGetIntegrationConfigInfo.Rootobject
End Class
