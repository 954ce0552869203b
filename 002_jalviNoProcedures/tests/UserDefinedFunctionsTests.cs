using System.Data.SqlTypes;
using jalviNo.Procedures;
using Xunit;

public class UserDefinedFunctionsTests
{
    static SqlInt32 Number(int? value) => value.HasValue ? new SqlInt32(value.Value) : SqlInt32.Null;

    [Fact]
    public void FncOperCFOP_classifies_an_operation_by_Oper()
    {
        Assert.Equal("10", UserDefinedFunctions.FncOperCFOP("5102", "000", 0, 0).Value);
        Assert.Equal("20", UserDefinedFunctions.FncOperCFOP("5102", "000", 0, 7).Value);
    }

    [Theory]
    [InlineData("5405", "010", 5, 0, "1")]     // a fine under 10 with a matching code
    [InlineData("5102", "040", 10, 0, "10")]   // a fine of 10 or more, whatever the codes
    [InlineData("5102", "000", 1, 0, "1")]     // a fine of 1 leaves the "10"/"20" branch
    [InlineData("5405", "010", 5, null, "5")]  // a null Oper counts as not 0
    [InlineData("5102", null, 0, 0, null)]     // a null code gives null
    [InlineData("5102", "0", 0, 0, null)]      // so does a code without a second character
    public void FncOperCFOP_branches(string cfop, string cst, int multa, int? oper, string expected)
    {
        var result = UserDefinedFunctions.FncOperCFOP(cfop, cst, multa, Number(oper));
        Assert.Equal(expected, result.IsNull ? null : result.Value);
    }

    [Fact]
    public void FncSplit_returns_the_field_at_the_index()
    {
        Assert.Equal("b", UserDefinedFunctions.FncSplit("a;b;c", ";", 2, "").Value);
    }

    [Theory]
    [InlineData("a;b;c", -1, "", "c")]                 // negative counts from the end
    [InlineData("a;b;c", 0, "", "3")]                  // 0 gives the number of fields
    [InlineData("a;b;c", 4, "", null)]                 // past the end gives null
    [InlineData("a;b;c", -4, "", null)]                // and so does past the start
    [InlineData("x;16122026", 2, "D", "16/12/2026")]  // ddmmyyyy as dd/mm/yyyy
    [InlineData("x;1234,56", 2, "N", "1234.56")]      // a decimal comma becomes a point
    [InlineData("a;;c", 2, "N", "0")]                  // an empty number is 0
    [InlineData("a;b;c", 2, null, "b")]                // a null type gives the field as it is
    public void FncSplit_index_and_type_rules(string palavra, int indice, string tipo, string expected)
    {
        var result = UserDefinedFunctions.FncSplit(palavra, ";", indice, tipo);
        Assert.Equal(expected, result.IsNull ? null : result.Value);
    }

    [Fact]
    public void FncSplit_null_inputs()
    {
        Assert.True(UserDefinedFunctions.FncSplit(SqlString.Null, ";", 1, "").IsNull);
        Assert.True(UserDefinedFunctions.FncSplit("a;b", ";", SqlInt32.Null, "").IsNull);
        Assert.Equal("a;b", UserDefinedFunctions.FncSplit("a;b", SqlString.Null, 1, "").Value);
    }
}
