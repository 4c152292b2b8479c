using System;
using System.Collections.Specialized;
using System.Text.RegularExpressions;

namespace ExcelTemplateDesigner
{
	public class Arguments
	{
		StringDictionary Parameters;

		public Arguments()
		{
			Parameters = new StringDictionary();
		}

		public Arguments(string[] Args)
		{
			Parameters = new StringDictionary();
			// Split with count 3 yields 1 part for a bare value ("value1"), 2 for a bare switch
			// ("-param5" gives "", "param5") and 3 for switch=value or switch:value
			// ("/param4=happy" gives "", "param4", "happy"). The = or : counts only after a
			// switch, so a separate value such as C:\a=b.txt stays whole.
			Regex Spliter = new Regex(@"^-{1,2}|^/|(?<=^(?:-{1,2}|/)[^=:]*)[=:]",
				RegexOptions.IgnoreCase | RegexOptions.Compiled);

			// Drops one optional quote at each end, e.g. 'nice' becomes nice; the lazy group keeps
			// the closing quote out of the capture.
			Regex Remover = new Regex(@"^['""]?(.*?)['""]?$",
				RegexOptions.IgnoreCase | RegexOptions.Compiled);

			string Parameter = null;
			string[] Parts;

			// Valid parameters forms:
			// {-,/,--}param{ ,=,:}((",')value(",'))
			// Examples: 
			// -param1 value1 --param2 /param3:"Test-:-work" 
			//   /param4=happy -param5 '--=nice=--'
			foreach (string Txt in Args)
			{
				// Look for new parameters (-,/ or --) and a
				// possible enclosed value (=,:)
				Parts = Spliter.Split(Txt, 3);

				switch (Parts.Length)
				{
					// Found a value (for the last parameter 
					// found (space separator))
					case 1:
						if (Parameter != null)
						{
							// The first occurrence of a parameter wins; later duplicates are
							// dropped, never overwritten.
							if (!Parameters.ContainsKey(Parameter))
							{
								Parts[0] =
									Remover.Replace(Parts[0], "$1");

								Parameters.Add(Parameter, Parts[0]);
							}
							Parameter = null;
						}
						// else Error: no parameter waiting for a value (skipped)
						break;

					// Found just a parameter
					case 2:
						// The last parameter is still waiting. 
						// With no value, set it to true.
						if (Parameter != null)
						{
							if (!Parameters.ContainsKey(Parameter))
								Parameters.Add(Parameter, "true");
						}
						// Held until the next token decides whether it takes a separate value or
						// becomes "true".
						Parameter = Parts[1];
						break;

					// Parameter with enclosed value
					case 3:
						// The last parameter is still waiting. 
						// With no value, set it to true.
						if (Parameter != null)
						{
							if (!Parameters.ContainsKey(Parameter))
								Parameters.Add(Parameter, "true");
						}

						Parameter = Parts[1];

						// Remove possible enclosing characters (",')
						if (!Parameters.ContainsKey(Parameter))
						{
							Parts[2] = Remover.Replace(Parts[2], "$1");
							Parameters.Add(Parameter, Parts[2]);
						}

						Parameter = null;
						break;
				}
			}
			// In case a parameter is still waiting
			if (Parameter != null)
			{
				if (!Parameters.ContainsKey(Parameter))
					Parameters.Add(Parameter, "true");
			}
		}

		public enum CommandLineArgument
		{
			XML,
			TempFile,
			NewTemplate,
			HasLicenseKey,
		}


		// Retrieve a parameter value if it exists 
		// (overriding C# indexer property)
		public string this[string Param]
		{
			get
			{
				// StringDictionary keys are case-insensitive, and a missing key returns null.
				return (Parameters[Param]);
			}
		}
		public string this[CommandLineArgument Param]
		{
			get
			{
				// The key is the enum member name, e.g. "TempFile".
				return (Parameters[Param.ToString()]);
			}
		}

		public void AddParameter(string parameterName, string parameterValue)
		{
			// Unlike the constructor, this throws on a key that is already present.
			Parameters.Add(parameterName, parameterValue);
		}
	}
}
