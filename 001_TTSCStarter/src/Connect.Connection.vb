Imports Word = Microsoft.Office.Interop.Word

Partial Public Class Connect

    ''' <summary>
    ''' Word hands over itself and the add-in's instance. Its document events go to the handlers that
    ''' restore and store the cursor position and start TTSC 5.13.
    ''' </summary>
    Private Sub Connect_Connection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, _
                                   ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        applicationObject = application
        addInInstance = addInInst
        WordGlobal_definst = CType(application, Word.Application)
        AddHandler WordGlobal_definst.DocumentOpen, AddressOf NewDocOpened
        AddHandler WordGlobal_definst.DocumentBeforeClose, AddressOf NewDocClosed
        AddHandler WordGlobal_definst.DocumentBeforeSave, AddressOf NewDocSaved
    End Sub

End Class
