Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.VisualStudio.TestTools.UnitTesting

<TestClass>
Public Class UpdaterTests
    ''' <summary>
    ''' Ticks only while a message loop runs, such as a modal window opened by CheckForUpdate, and
    ''' closes that window.
    ''' </summary>
    Private WithEvents answer As Timer
    ''' <summary>
    ''' Each closed window appends its caption plus ";", so ";" means one window with an empty
    ''' caption.
    ''' </summary>
    Private captions As String = ""

    Private Sub Answer_Tick() Handles answer.Tick
        ' Snapshot with ToArray because closing a form changes OpenForms mid-loop.
        For Each form As Form In Application.OpenForms.Cast(Of Form).ToArray()
            captions &= form.Text & ";"
            form.Close()
        Next
    End Sub

    <TestMethod>
    Public Sub CheckForUpdate_AnswersWhatTheHostServes()
        Dim folder = Path.Combine(AppContext.BaseDirectory, "publish")
        Environment.SetEnvironmentVariable("UPDATE_URL", "file://" & folder & "/")
        Dim versionFile = Path.Combine(folder, "version.txt")
        Dim installer = Path.Combine(Path.GetTempPath(), "GetNewCodes.exe")
        ' Deleted first so the final byte comparison proves the third check wrote it.
        File.Delete(installer)
        answer = New Timer With {.Interval = 200, .Enabled = True}
        File.WriteAllText(versionFile, "1.0.0.0")
        CheckForUpdate()
        Assert.AreEqual("", captions)
        File.WriteAllText(versionFile, "next")
        ' An unparseable version string is expected to show one untitled window.
        CheckForUpdate()
        Assert.AreEqual(";", captions)
        File.WriteAllText(versionFile, "2.0")
        CheckForUpdate()
        Assert.AreEqual(";Update;", captions)
        CollectionAssert.AreEqual(File.ReadAllBytes(Path.Combine(folder, "GetNewCodes.exe")), File.ReadAllBytes(installer))
    End Sub
End Class
