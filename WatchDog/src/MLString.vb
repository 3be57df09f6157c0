' Looks up localized UI strings by numeric ID in the embedded WatchDog.MultiLang resources. The
' lookup uses the current thread's UI culture, which ml_UseCulture sets.
Option Strict On
Option Explicit On

Imports System
Imports System.Reflection
Imports System.Resources
Imports System.Threading
Imports System.Globalization

Module MLString
    Dim RootNamespace As String = "WatchDog"
    Public ResMgr As New ResourceManager(RootNamespace & ".MultiLang", Assembly.GetExecutingAssembly())
    Public SupportedCultures() As String = New String() {"en", "ru"}

    Public Sub ml_UseCulture(ByVal ci As CultureInfo)
        Thread.CurrentThread.CurrentUICulture = ci
    End Sub

    Public Function ml_string(ByVal StringID As Integer, Optional ByVal Text As String = "") As String
        ' The key is an underscore followed by the number, so ID 310 reads the entry "_310"; a
        ' missing key yields Nothing.
        Return ResMgr.GetString("_" & StringID.ToString)
    End Function

    Public Function ml_resource(ByVal StringID As Integer) As String
        Return ResMgr.GetString("_" & StringID.ToString)
    End Function

End Module
