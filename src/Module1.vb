''' <summary>
''' Holds state shared across the forms: the logged-in user code, a month-query flag, a totals
''' structure and the database connection string.
''' </summary>
Module Module1

    Public Usuario As String
    Public ConsultaMes As Boolean
    Public Structure _Totales
        Public Recibido As Double
        Public AbonadoDia As Double
        Public AbonadoCtaCte As Double
        Public Anticipo As Double
        Public Vuelto As Double
        Public AFecha As Double
        Public PagosDP As Double
    End Structure
    Public sConexion As String = "uid=<user>;pwd=<password>;database=rd083bd02;language=Español;address=db.example,8058;"

End Module
