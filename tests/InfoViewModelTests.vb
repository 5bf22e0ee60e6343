Imports System.Net
Imports Xunit

Public Class InfoViewModelTests

    ''' <summary>
    ''' An InfoData as GetInfo fills it from the network and the saved settings.
    ''' </summary>
    Private Shared Function Filled() As InfoData
        ' Every validated field holds a valid value, so a test sees only the error of the field it
        ' changes.
        Return New InfoData With {.LanIP = "192.0.2.2", .WanIP = "198.51.100.7", .DefaultGatewayIP = IPAddress.Parse("192.0.2.1"),
            .Ssl = True, .EmailFrom = "from@example.com", .Server = "smtp.example.com", .SavePassword = True, .Password = "segreta",
            .Port = 25, .EmailTo = "to@example.com", .Timeout = 60}
    End Function

    ''' <summary>
    ''' The names PropertyChanged gives while action runs.
    ''' </summary>
    Private Shared Function Raised(infoVM As InfoViewModel, action As Action) As List(Of String)
        Dim names As New List(Of String)

        ' Each call attaches its own handler, which writes to its own list, so names from earlier
        ' calls don't mix in.
        AddHandler infoVM.PropertyChanged, Sub(sender, e) names.Add(e.PropertyName)
        action()
        Return names
    End Function

    ''' <summary>
    ''' The fields the indexer reports errors for, in the order ValidationAction raises them.
    ''' </summary>
    Private Shared ReadOnly mValidated As String() = {"EmailFrom", "Server", "Port", "EmailTo", "Timeout"}

    <Fact>
    Public Sub NoErrorUntilAFieldIsEdited()
        Dim data As InfoData = Filled()
        data.EmailFrom = "non valida"
        Dim infoVM As New InfoViewModel(data)

        ' Right after construction no field reports an error, not even the invalid EmailFrom.
        ' Editing Server makes only Server report, so a field's error shows once that field is
        ' edited.
        Assert.All(mValidated, Sub(name) Assert.Null(infoVM(name)))
        infoVM.Server = ""
        Assert.Equal("server is missing", infoVM("Server"))
        Assert.Null(infoVM("EmailFrom"))
    End Sub

    <Fact>
    Public Sub EditWritesThroughAndRaisesOnlyOnChange()
        Dim data As InfoData = Filled()
        Dim infoVM As New InfoViewModel(data)

        ' A new value raises exactly one event, for EmailTo, and lands in the InfoData passed in,
        ' so the view model writes through to it.
        Assert.Equal({"EmailTo"}, Raised(infoVM, Sub() infoVM.EmailTo = "altro@example.com"))
        Assert.Equal("altro@example.com", data.EmailTo)
        ' Assigning the value a field already holds raises nothing.
        Assert.Empty(Raised(infoVM, Sub() infoVM.EmailFrom = "from@example.com"))
    End Sub

    <Theory>
    <InlineData("EmailFrom", "SMTP")>
    <InlineData("EmailTo", "Send to")>
    Public Sub EmailAddressIsMissingWrongOrAList(field As String, label As String)
        Dim infoVM As New InfoViewModel(Filled())

        ' CallByName sets the property by name, so one test covers both address fields; label is
        ' the field's name as it appears in the message.
        CallByName(infoVM, field, CallType.Let, "")
        Assert.Equal("email in " & label & " is missing", infoVM(field))
        CallByName(infoVM, field, CallType.Let, "nome@dominio")
        Assert.Equal("email in " & label & " is wrong", infoVM(field))
        ' A comma-separated list of valid addresses passes, and Email.Invia sends the To entry as
        ' such a list.
        CallByName(infoVM, field, CallType.Let, "a@example.com, b.c@example.org")
        Assert.Null(infoVM(field))
    End Sub

    <Fact>
    Public Sub EmptiedServerPortAndTimeoutAreMissing()
        Dim infoVM As New InfoViewModel(Filled())

        infoVM.Server = ""
        ' Port and Timeout set to Nothing count as missing, like an emptied Server.
        infoVM.Port = Nothing
        infoVM.Timeout = Nothing
        Assert.Equal("server is missing", infoVM("Server"))
        Assert.Equal("port is missing", infoVM("Port"))
        Assert.Equal("timeout is missing", infoVM("Timeout"))
    End Sub

    <Fact>
    Public Sub ValidationActionReportsEveryFieldOfAnEmptyForm()
        Dim infoVM As New InfoViewModel(New InfoData())
        Dim messages As New List(Of String)

        ' Each message is read while its event is raised, as a binding re-reads the indexer.
        AddHandler infoVM.PropertyChanged, Sub(sender, e) messages.Add(infoVM(e.PropertyName))
        ' With an empty InfoData and no edits, ValidationAction raises one event for each
        ' validated field, in order, and every field reports missing.
        infoVM.ValidationAction(Nothing)
        Assert.Equal({"email in SMTP is missing", "server is missing", "port is missing", "email in Send to is missing", "timeout is missing"}, messages)
    End Sub

    <Fact>
    Public Sub WanIPAndGatewayAssignAndRaiseFromNothing()
        Dim data As New InfoData()
        Dim infoVM As New InfoViewModel(data)
        Dim gateway As IPAddress = IPAddress.Parse("192.0.2.1")

        ' On a fresh InfoData, assigning Nothing to WanIP and DefaultGatewayIP still raises one
        ' event each.
        Assert.Equal({"WanIP", "DefaultGatewayIP"}, Raised(infoVM, Sub()
                                                                     infoVM.WanIP = Nothing
                                                                     infoVM.DefaultGatewayIP = Nothing
                                                                 End Sub))
        Assert.Equal({"WanIP", "DefaultGatewayIP"}, Raised(infoVM, Sub()
                                                                     infoVM.WanIP = "198.51.100.7"
                                                                     infoVM.DefaultGatewayIP = gateway
                                                                 End Sub))
        Assert.Equal("198.51.100.7", data.WanIP)
        ' Same, not Equal: the view model keeps the very IPAddress instance it was given.
        Assert.Same(gateway, data.DefaultGatewayIP)
        Assert.Empty(Raised(infoVM, Sub()
                                        infoVM.WanIP = "198.51.100.7"
                                        ' An equal WanIP string and an equal but new IPAddress
                                        ' raise nothing, so the change check compares by value,
                                        ' not by reference.
                                        infoVM.DefaultGatewayIP = IPAddress.Parse("192.0.2.1")
                                    End Sub))
    End Sub

End Class
