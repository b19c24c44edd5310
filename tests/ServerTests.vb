Imports System.ServiceModel
Imports LorroTro.AutomationInterface.Contract

Public Class ServerTests
    ' The server must be running (the test script starts it).
    <Fact>
    Public Sub ClientMadeAsTheShellMakesItReachesIsAlive()
        Dim factory As New ChannelFactory(Of IAutomationInterfaceService)(New NetTcpBinding("customTcpBinding"), "net.tcp://localhost:7788/Launch")
        Dim channel As IAutomationInterfaceService = factory.CreateChannel()
        channel.Initialize()
        Assert.True(channel.IsAlive())
        factory.Close()
    End Sub
End Class
