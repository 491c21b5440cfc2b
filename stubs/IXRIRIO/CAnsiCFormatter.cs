// Stand-in for IXRIRIO.CommonTools2, another vendor's tool library that no registry serves:
// formats values with an ANSI C printf format, e.g. "%.2f" or "%5d %s".
using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace IXRIRIO.CommonTools2
{
	public static class CAnsiCFormatter
	{
		// flags, width, precision, length modifier, conversion
		private static readonly Regex s_spec = new Regex(@"%([-0]*)(\d*)(?:\.(\d+))?[hlL]*([diuxXeEfFgGs%])");

		public static string formatString(string a_format, object[] a_values)
		{
			int next = 0;
			return s_spec.Replace(a_format, m =>
			{
				char conv = m.Groups[4].Value[0];
				if (conv == '%')
				{
					return "%";
				}
				int precision = m.Groups[3].Success ? int.Parse(m.Groups[3].Value) : 6;
				object value = a_values[next++];
				CultureInfo c = CultureInfo.InvariantCulture;
				string text;
				switch (conv)
				{
					case 'd': case 'i': case 'u':
						text = Convert.ToInt64(value).ToString(c);
						break;
					case 'x': case 'X':
						text = Convert.ToInt64(value).ToString(conv.ToString());
						break;
					case 'f': case 'F':
						text = Convert.ToDouble(value).ToString("F" + precision, c);
						break;
					case 'e': case 'E':
						text = Convert.ToDouble(value).ToString("0." + new string('0', precision) + conv + "+00", c);
						break;
					case 'g': case 'G':
						text = Convert.ToDouble(value).ToString(conv.ToString() + Math.Max(precision, 1), c);
						break;
					default:
						text = Convert.ToString(value, c);
						break;
				}
				int width = m.Groups[2].Value.Length > 0 ? int.Parse(m.Groups[2].Value) : 0;
				string flags = m.Groups[1].Value;
				if (flags.Contains("-"))
				{
					return text.PadRight(width);
				}
				if (flags.Contains("0") && conv != 's' && text.Length < width)
				{
					int sign = text.StartsWith("-") ? 1 : 0;
					return text.Substring(0, sign) + new string('0', width - text.Length) + text.Substring(sign);
				}
				return text.PadLeft(width);
			});
		}
	}
}
