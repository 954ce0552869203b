// Does SQL Server's part for the SQL CLR functions: calls the one named by the first argument with
// the rest of the command line as its SQL arguments (the word NULL for a SQL null) and prints what
// it returns.
using System;
using System.Data.SqlTypes;
using jalviNo.Procedures;

static class Program
{
    static SqlString Text(string value) => value == "NULL" ? SqlString.Null : new SqlString(value);

    static SqlInt32 Number(string value) => value == "NULL" ? SqlInt32.Null : new SqlInt32(int.Parse(value));

    static int Main(string[] args)
    {
        SqlString result;
        if (args.Length == 5 && args[0] == "FncOperCFOP")
            result = UserDefinedFunctions.FncOperCFOP(Text(args[1]), Text(args[2]), Number(args[3]), Number(args[4]));
        else if (args.Length == 5 && args[0] == "FncSplit")
            result = UserDefinedFunctions.FncSplit(Text(args[1]), Text(args[2]), Number(args[3]), Text(args[4]));
        else
        {
            Console.Error.WriteLine("usage: example.exe FncOperCFOP <CFOP> <CST> <Multa> <Oper>");
            Console.Error.WriteLine("       example.exe FncSplit <Ds_Palavra> <Ds_Delimitador> <Qt_Indice> <Ds_Tipo>");
            return 2;
        }
        Console.WriteLine(result.IsNull ? "NULL" : result.Value);
        return 0;
    }
}
