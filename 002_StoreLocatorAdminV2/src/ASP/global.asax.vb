Imports StoreLocatorAdminV2
Imports Microsoft.VisualBasic
Imports System.Configuration
Imports System.Web
Imports System.Web.SessionState

Namespace Global.ASP
Public Class global_asax
    Inherits System.Web.HttpApplication

    ''' <summary>
    ''' Runs once when the application starts: it sets the Live, Demo and SystemDefine application
    ''' flags and loads the store categories into the shared GarreNex.StoreCategories field.
    ''' </summary>
    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)

        ' Fetch Live value from appSetting keys.
        If ConfigurationManager.AppSettings("strLive") Is Nothing = False Then
            Application.Item("Live") = ConfigurationManager.AppSettings.Item("strLive")
        Else
            Application.Item("Live") = False

        End If
        Application.Item("Live") = Application("Live")

        ' Fetch Demo value from appSetting keys.
        If ConfigurationManager.AppSettings("strDemo") Is Nothing = False Then
            Application.Item("Demo") = ConfigurationManager.AppSettings.Item("strDemo")
        Else
            Application.Item("Demo") = False
        End If

        ' Create the instance of the Wellatro.GarreNex class
        Dim objGarreNex As New StoreLocatorAdminV2.Wellatro.GarreNex

        ' Check system define value
        If Application("Live") = False Then
            If Not objGarreNex.getSystemDefine Then
                Application.Item("SystemDefine") = False
            Else
                Application.Item("SystemDefine") = True
            End If
        End If

        ' Load Store Categories
        StoreLocatorAdminV2.Wellatro.GarreNex.StoreCategories = objGarreNex.getStoreCategories()
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

End Class
End Namespace
