' Stand-in for the Sydadex framework: shared utilities (Sydadex.Shared). Log writes plain text lines to
' <application base dir>/App_Data/Logs/sydadex.log (or <temp dir>/sydadex.log when that cannot be written).
Namespace Sydadex.Shared

    Public NotInheritable Class Log
        Public Enum LevelType
            Debug
            Info
            Warn
            Err
            Fatal
            Aziende
        End Enum

        Public Enum LoggerType
            Application
            Log4Net
        End Enum

        Private Shared ReadOnly _Lock As New Object

        Public Shared ReadOnly Property FilePath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "App_Data", "Logs", "sydadex.log")

        ' One line: time, level, logger, message and, when given, the exception (its full text).
        ' extra: any further detail, written when not Nothing.
        Public Shared Sub WriteLog(level As LevelType, logger As LoggerType, message As String, ex As Exception, extra As Object)
            Dim line As String = String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} [{1}] {2}: {3}{4}{5}", Now, level, logger, message,
                                               If(extra Is Nothing, "", " | " & extra.ToString()), If(ex Is Nothing, "", " | " & ex.ToString()))
            SyncLock _Lock
                Try
                    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FilePath))
                    IO.File.AppendAllText(FilePath, line & Environment.NewLine)
                Catch
                    Try
                        IO.File.AppendAllText(IO.Path.Combine(IO.Path.GetTempPath(), "sydadex.log"), line & Environment.NewLine)
                    Catch
                    End Try
                End Try
            End SyncLock
        End Sub
    End Class

    Public NotInheritable Class MathFunctions
        ' amount plus VAT at vatRate percent, rounded half away from zero to decimals.
        Public Shared Function PiuIVA(amount As Decimal, vatRate As Decimal, decimals As Integer) As Decimal
            Return Math.Round(amount * (1D + vatRate / 100D), decimals, MidpointRounding.AwayFromZero)
        End Function
    End Class

    Public NotInheritable Class Stringhe
        Private Const Digits As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        Public Shared Function Base36Encode(value As Long) As String
            If value = 0 Then Return "0"
            Dim s As String = String.Empty
            Dim v As Decimal = Math.Abs(CDec(value))
            While v > 0
                s = Digits(CInt(v Mod 36)) & s
                v = Decimal.Truncate(v / 36)
            End While
            Return If(value < 0, "-" & s, s)
        End Function
    End Class

End Namespace
