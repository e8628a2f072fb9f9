' The caller's part: makes a fresh data and reports database from the shipped SQL files, opens the
' two connections, creates the listing class that holds the CrearListado… named on the command line
' and calls it with the arguments given there (dates as yyyy-MM-dd).
Imports System.Data.OleDb
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Utilidades

Module Program

    <STAThread>
    Function Main(ByVal args As String()) As Integer
        ' Each run starts from newly built databases, so a listing sees only the seed rows and
        ' nothing left by an earlier run.
        Dim conexion As OleDbConnection = NuevaBase("datos.db")
        Dim conexionInformes As OleDbConnection = NuevaBase("informes.db")
        Dim colores As New Colorear(Color.White, Color.SteelBlue, Color.LightYellow)
        ' The first of these classes with a public method named by the first argument runs it, and
        ' the classes after it are not tried.
        For Each clase In {GetType(Listados_Stock), GetType(Listados_Estadisticas), GetType(Listados_Agenda_Bonos)}
            Dim metodo As MethodInfo = clase.GetMethod(args(0))
            If metodo Is Nothing Then Continue For
            ' Argument i+1 fills parameter i, converted with the invariant culture; a parameter
            ' past the given arguments takes its declared default, or DBNull.Value when none is
            ' declared.
            Dim valores As Object() = metodo.GetParameters().Select(Function(p, i) If(i + 1 < args.Length, Convert.ChangeType(args(i + 1), p.ParameterType, CultureInfo.InvariantCulture), p.DefaultValue)).ToArray()
            ' The listing's constructor and method both throw wrapped in
            ' TargetInvocationException, so the inner message is printed and 1 returned; 0 means
            ' the listing ran, and 2 that no class had the method.
            Try
                Dim listado As Object = Activator.CreateInstance(clase, conexion, conexionInformes, New Point(100, 100), New Size(400, 120),
                                                                 colores, New Redimensionar(), "es-ES", "Stocks", False)
                metodo.Invoke(listado, valores)
                Console.WriteLine(args(0) & " ended.")
                ' A listing that leaves a form open keeps the process in that form's message loop
                ' until it closes.
                If Application.OpenForms.Count > 0 Then Application.Run(Application.OpenForms(0))
                Return 0
            Catch ex As TargetInvocationException
                Console.WriteLine(args(0) & " stopped: " & ex.InnerException.Message)
                Return 1
            End Try
        Next
        Console.WriteLine("No listing is named " & args(0) & ".")
        Return 2
    End Function

    Private Function NuevaBase(ByVal fichero As String) As OleDbConnection
        File.Delete(fichero)
        Dim conexion As New OleDbConnection("Data Source=" & fichero)
        conexion.Open()
        ' The schema has to run before the seed, because the seed's rows go into the tables it
        ' creates.
        For Each sql In {"esquema.sql", "semilla.sql"}
            Call New OleDbCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sql)), conexion).ExecuteNonQuery()
        Next
        conexion.Close()
        Return conexion
    End Function

End Module
