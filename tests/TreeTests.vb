''' <summary>
''' Builds the default interface tree, clears the copy held in memory and loads it back from file.
''' It then checks the interface names, the ten commands of each interface, and that USB Reset's
''' single step sends 0x030C00.
''' </summary>
Public Class TreeTests
    <Fact>
    Public Sub DefaultTreeIsSavedAndReadBack()
        Tree_Interface.buildInterfaceTreeNew()
        Tree_Interface.tree = Nothing
        Tree_Interface.loadInterfaceTreeFromFile()
        Dim tree As TreeItem = Tree_Interface.tree
        Assert.Equal(cOUT_Command_Definition_Dialog.InterfaceNameList, tree.interfaceList.Select(Function(i) i.sName).ToArray())
        Assert.All(tree.interfaceList, Sub(i) Assert.Equal(10, i.commandList.Length))
        Dim usbReset As cStep = tree.selectTree_Interface("USB").selectInterfaceCommand("Reset").selectInterfaceCommandStep(0)
        Assert.Equal("0x030C00", usbReset.sSend)
        Assert.Equal(1, tree.selectTree_Interface("USB").selectInterfaceCommand("Reset").stepList.Count)
    End Sub
End Class
