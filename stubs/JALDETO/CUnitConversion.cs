// Stand-in for JALDETO.Conversion, another vendor's unit conversion library that no registry serves:
// evaluates a conversion formula written in VALUE (or BASE, the value in its base unit), e.g.
// "VALUE * 1.8 + 32", for one value.
using System;
using System.Data;
using System.Globalization;

namespace JALDETO.Conversion
{
	public static class CUnitConversion
	{
		public static double CalculateFormula(double a_value, string a_formula)
		{
			string value = "(" + a_value.ToString("R", CultureInfo.InvariantCulture) + ")";
			string expression = a_formula.Replace("VALUE", value).Replace("BASE", value);
			return Convert.ToDouble(new DataTable().Compute(expression, null), CultureInfo.InvariantCulture);
		}
	}
}
