/*
 * Two independent SQL Server CLR scalar functions with no shared state: one maps the second
 * characters of two codes, plus two integers, to one of four string results; the other splits a
 * string on a delimiter and returns the piece count or one piece, optionally reformatted.
 */
using System;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using Microsoft.SqlServer.Server;

namespace jalviNo.Procedures
{
    public class UserDefinedFunctions
    {
        [SqlFunction]
        public static SqlString FncOperCFOP(SqlString CFOP, SqlString CST, SqlInt32 Multa, SqlInt32 Oper)
        {
            // Only the second character of each code is compared; a null code, or one shorter than
            // two characters, has none and gives null.
            if (CFOP.IsNull || CST.IsNull || CFOP.Value.Length < 2 || CST.Value.Length < 2) return SqlString.Null;
            var cst = CST.Value.Substring(1, 1);
            var cfop = CFOP.Value.Substring(1, 1);
            // Oper 0 picks the first result of each pair ("1" or "10"); any other value picks the
            // second.
            if (Multa < 10 && (cfop == "4" || cst == "1" || cst == "3" || cst == "6" || cst == "7"))
            {
                if (Oper == 0)
                    return "1";
                return "5";
            }
            // && binds tighter than ||, so Multa >= 10 alone reaches this branch; e.g. cfop "1",
            // cst "0", Multa 0, Oper 0 gives "10".
            if ((cfop == "1" || cfop == "2") && (cst == "0" || cst == "2") && Multa != 1 || Multa >= 10)
            {
                if (Oper == 0)
                    return "10";
                return "20";
            }
            if (cst == "4" || cst == "5" || cst == "9" || (cfop != "1" && cfop != "2") || Multa == 1)
            {
                if (Oper == 0)
                    return "1";
                return "5";
            }
            if (Oper == 0)
                return "1";
            return "5";
        }

        [SqlFunction]
        public static SqlString FncSplit(SqlString Ds_Palavra, SqlString Ds_Delimitador, SqlInt32 Qt_Indice, SqlString Ds_Tipo)
        {
            if (Ds_Palavra.IsNull || Qt_Indice.IsNull) return SqlString.Null;
            if (Ds_Delimitador.IsNull) return Ds_Palavra.Value;
            int fIndice = (Qt_Indice.Value == 0 ? 1 : Qt_Indice.Value);

            string[] Ds_Cadeia = Ds_Palavra.Value.Split(new string[] { Ds_Delimitador.Value }, StringSplitOptions.None);

            // An index of 0 returns the number of pieces, e.g. "a;b;c" with ";" gives "3".
            if (Qt_Indice.Value == 0) return Ds_Cadeia.Length.ToString();
            if (Ds_Cadeia.Length < Math.Abs(Qt_Indice.Value)) return SqlString.Null;

            // Positive indexes count from 1 at the start, negative from the end: "a;b;c" with -1
            // reads element 3 - 1 = 2, "c"; index 4 exceeds the 3 pieces and gave null above.
            string Ds_Return = fIndice > 0? Ds_Cadeia[fIndice - 1]: Ds_Cadeia[Ds_Cadeia.Length - Math.Abs(fIndice)];

            if (Ds_Tipo.IsNull) return Ds_Return;
            // For type "N" an empty piece becomes "0"; other types return it empty.
            if (Ds_Return == "") if (Ds_Tipo.Value == "N") return "0"; else return Ds_Return;

            if (Ds_Tipo.Value == "D")
                return Ds_Return.Substring(0, 2) + "/" + Ds_Return.Substring(2, 2) + "/" + Ds_Return.Substring(4);

            if (Ds_Tipo.Value == "N")
                return Ds_Return.Replace(",",".");

            return Ds_Return;
        }
    }
}
