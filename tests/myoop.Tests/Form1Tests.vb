Public Class Form1Tests
    <Fact>
    Sub WithoutServerShowsGermanStatusOnRed()
        Using form = StartForm1("http://127.0.0.1:1/")
            Assert.True(WaitFor(Function() form.LStatus.BackColor = Color.Red))
            Assert.Equal("Kein Server verfügbar. Nächster Version wird in 10 Sekunden gestartet", form.LStatus.Text)
        End Using
    End Sub
End Class
