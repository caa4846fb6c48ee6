''' <summary>
''' Drives the email web service client against a local server in both calling styles: a blocking
''' ShowModules call whose text result is checked directly, and an asynchronous GetAttachedDocuments
''' call whose result arrives only through its completed event.
''' </summary>
Public Class ServiceTests

    <Fact>
    Public Sub ElraVikEmailSvc_AnswersABlockingCall_AndAnAsyncCallThroughItsCompletedEvent()
        Using objServer As ElraVikServer = StartServer()
            Using objSvc As New TorteRo.ElraVikEmailSvc With {.Url = objServer.Url & "WebSvc/ElraVikEmailSvc.asmx"}
                Assert.Contains("2,Trademarks", objSvc.ShowModules("jsmith", "elravik1"))

                Dim objCompleted As TorteRo.GetAttachedDocumentsCompletedEventArgs = Nothing
                AddHandler objSvc.GetAttachedDocumentsCompleted, Sub(sender, e) objCompleted = e
                objSvc.GetAttachedDocumentsAsync("jsmith", "elravik1", "1001", 2)
                ' The async call returns immediately, so the test polls until the handler has
                ' captured the event args.
                WaitUntil(Function() objCompleted IsNot Nothing)
                Assert.Null(objCompleted.Error)
                Assert.Contains(objCompleted.Result, Function(d) d.DocumentProfileID = 0 AndAlso d.FileName = "acme.png")
            End Using
        End Using
    End Sub

End Class
