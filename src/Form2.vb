''' <summary>
''' Window that Form1 shows while pinging; its Label2 counts failed rounds.
''' </summary>
Public Class Form2

End Class
