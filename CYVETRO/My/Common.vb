' Logging, clamping and enum-conversion helpers, reachable without a module prefix. Exceptions are
' logged at Error level unless a level is given, with the type name and stack trace added.
Option Strict On
Option Explicit On

Namespace My
<HideModuleName()> _
Friend Module Common
    Private ReadOnly logger As Microsoft.VisualBasic.Logging.Log = My.Application.Log
    Private ReadOnly newLine As String = Environment.NewLine

    Friend Sub LogWriteExc(ByVal ex As Exception)
        LogWriteExc(ex, TraceEventType.Error)
    End Sub

    Friend Sub LogWriteExc(ByVal ex As Exception, ByVal level As TraceEventType)
        logger.WriteException(ex, level, "(" + ex.GetType.ToString + ")" _
                              + newLine + ex.StackTrace + newLine)
    End Sub

    ''' <summary>
    ''' Clamps Value into Min..Max: Clip(12, 0, 10) gives 10, Clip(-3, 0, 10) gives 0; if Min
    ''' exceeds Max, Max is returned.
    ''' </summary>
    Public Function Clip(ByVal Value As Integer, ByVal Min As Integer, ByVal Max As Integer) As Integer

        Return Math.Min(Math.Max(Value, Min), Max)

    End Function
    Public Function ToFormat(ByVal format As Integer) As FenveLia.Products.ZENNETIX.Format
        Return CType(format, FenveLia.Products.ZENNETIX.Format)
    End Function
    Public Function ToMode(ByVal mode As Integer) As FenveLia.Products.ZENNETIX.Mode
        Return CType(mode, FenveLia.Products.ZENNETIX.Mode)
    End Function

End Module

End Namespace
