Imports mvc
Imports Midevik.My

''' <summary>
''' Rules of the library that the program's jobs rest on, with the main window's views in place.
''' </summary>
<TestFixture>
Public Class LibraryTests
    Inherits MainWindowTest

    <Test>
    Public Sub ParameterByNameTakesTheFirstNameThatContainsTheText()
        main = Start()
        Assert.That(Model.Parameter("ew").Name, Iz.EqualTo("ew"))
        Assert.That(Model.Parameter("EWENA").Name, Iz.EqualTo("ewEna"))
        Assert.That(Model.Parameter("vcap").Name, Iz.EqualTo("actVcap"))
        Assert.That(Model.Parameter("nothing like it"), Iz.Null)
    End Sub

    <Test>
    Public Sub HasChangesIsRaisedOnlyWhenThePendingStateFlips()
        MySettings.Default.Automatic = False
        main = Connected(Start())
        ' A change written brings the model's remembered state to none pending, whatever came before.
        Model.Parameter("Vtrim").Value = 4
        main.tsbWrite.PerformClick()
        Dim raised As New List(Of Boolean)
        Dim record As Model.HasChangesEventHandler = Sub(pending) raised.Add(pending)
        AddHandler Model.HasChanges, record
        Try
            Model.Parameter("Vtrim").Value = 5
            Model.Parameter("Vset").Value = 1
            main.tsbWrite.PerformClick()
            Assert.That(raised, Iz.EqualTo({True, False}))
            Assert.That(Model.Find("voltage").Select(Function(v) v.Parameter.Name), Iz.EquivalentTo({"Vfix", "actVcap", "Vset", "Vtrim"}))
            Assert.That(Model.Find(""), Iz.Empty)
        Finally
            RemoveHandler Model.HasChanges, record
        End Try
    End Sub
End Class
