' Mono keeps the registry in files under the user's home (~/.mono/registry).
Public Class RegistryComTests
    ''' <summary>
    ''' A fresh GUID as the second argument keeps each test's values apart from other runs.
    ''' </summary>
    Private ReadOnly reg As New RegistryCom("ZenviraTest", Guid.NewGuid().ToString("N"))

    <Fact>
    Public Sub ValuesAreSavedReadDeletedAndRemoved()
        ' A missing value gives back the default that was passed in.
        Assert.Equal("def", reg.GetCurrentUserRegistry("Settings", "Name", "def"))
        reg.SaveCurrentUserRegistry("Settings", "Name", "値1")
        reg.SaveCurrentUserRegistry("Settings", "Other", "x")
        Assert.Equal("値1", reg.GetCurrentUserRegistry("Settings", "Name", "def"))
        Assert.Equal("def", reg.GetCurrentUserRegistry("Settings", "Missing", "def"))
        ' Deleting one value leaves its siblings, while removing the key drops them all.
        reg.DeleteCurrentUserRegistry("Settings", "Name")
        Assert.Equal("def", reg.GetCurrentUserRegistry("Settings", "Name", "def"))
        Assert.Equal("x", reg.GetCurrentUserRegistry("Settings", "Other", "def"))
        reg.RemoveCurrentUserRegistryKey("Settings")
        Assert.Equal("def", reg.GetCurrentUserRegistry("Settings", "Other", "def"))
        ' Removes the whole Software\ZenviraTest tree; False means no error if it is already gone.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\ZenviraTest", False)
    End Sub
End Class
