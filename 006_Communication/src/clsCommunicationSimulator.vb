''' <summary>
''' Demo-mode companion of MessageAssembly. MessageAssembly only creates it; in demo mode the reads
''' skip the controller call, so no member of it is used.
''' </summary>
Public Class clsCommunicationSimulator

End Class
