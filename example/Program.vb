' Runs the AesCipher library against the file named by the first command-line argument. It prints
' the machine identifier and the grouped key, writes an encrypted copy and checks that it decrypts
' back to the original text, then writes the system information report and prints it.
Imports System.IO
Imports System.Text
Imports Configuration

' Uses the library as its Windows Forms caller does, for the file named on the command line.
Module Program
    Sub Main(ByVal args As String())
        ' args(0) must be present; with no argument the indexer throws before anything is printed.
        Dim filePath As String = Path.GetFullPath(args(0))
        Console.WriteLine("Machine identifier: """ & AesCipher.BuildHardwareIdentifier(True, True, True, False) & """")
        Console.WriteLine("Key: " & AesCipher.ColorConverter.BuildGroupedKey(True, True, True, False))

        Dim text As String = File.ReadAllText(filePath)
        Dim encryptedPath As String = filePath & ".encrypted"
        Dim cipher As New AesCipher()
        cipher.SaveEncryptedText(text, encryptedPath)
        ' The comparison decrypts the file just written with the same cipher instance, so True
        ' shows a full round trip.
        Console.WriteLine("Encrypted text: " & encryptedPath & ", reads back as the original: " & (cipher.LoadDecryptedText(encryptedPath) = text))

        Dim reportPath As String = filePath & ".report"
        File.WriteAllBytes(reportPath, cipher.CollectSystemInfoReport())
        Console.WriteLine("System information report: " & reportPath)
        Console.Write(Encoding.UTF8.GetString(File.ReadAllBytes(reportPath)))
    End Sub
End Module
