' Stand-in de la orden shutdown.exe de Windows: no apaga nada. Anota en shutdown.log (en su propia
' carpeta) la hora y los argumentos con que se le llamó, y los escribe por la salida.
Imports System.IO

Module Apagado

    Sub Main(ByVal args() As String)
        Dim strLinea As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & String.Join(" ", args)
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "shutdown.log"), strLinea & Environment.NewLine)
        Console.WriteLine(strLinea)
    End Sub

End Module
