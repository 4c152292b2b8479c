/*
 * Parses command-line style switches into a case-insensitive string dictionary and lets the add-in
 * set or read values by name or by the CommandLineArgument enum. A switch starting with -, -- or /
 * takes its value from an = in the same argument or from the next argument, and a switch with no
 * value becomes "true". During parsing the first value for a key wins, while AddParameter
 * overwrites. Reading a key that was never set returns null, so callers compare against literals
 * such as "1".
 */
using System.Collections.Specialized;
using System.Text.RegularExpressions;

namespace PowerPointTemplateDesigner
{
    public class Arguments
    {
        public enum CommandLineArgument
        {
            XML,
            TempFile,
            NewTemplate,
            HasLicenseKey
        }

        private StringDictionary Parameters;

        public Arguments()
        {
            Parameters = new StringDictionary();
        }

        public Arguments(string[] Args)
        {
            Parameters = new StringDictionary();
            // Splits at a leading "-", "--" or "/" and at "=", into at most three parts, e.g.
            // "-TempFile=a.txt" gives ["", "TempFile", "a.txt"] and "-NewTemplate" gives ["",
            // "NewTemplate"]. The = counts only after a switch, so a separate value such as
            // "a=b" stays whole.
            var splitter = new Regex(@"^-{1,2}|^/|(?<=^(?:-{1,2}|/)[^=]*)=", RegexOptions.IgnoreCase | RegexOptions.Compiled);
            // Strips one optional leading and one optional trailing quote, e.g. 'a b' becomes a b;
            // the lazy group keeps any inner quotes.
            var remover = new Regex(@"^['""]?(.*?)['""]?$", RegexOptions.IgnoreCase | RegexOptions.Compiled);

            // Holds a switch still waiting for its value: a following plain argument fills it, and
            // a following switch closes it as "true".
            string currentKey = null;
            foreach (string arg in Args)
            {
                var parts = splitter.Split(arg, 3);
                switch (parts.Length)
                {
                    // A plain argument is used as the value of a pending switch, or dropped when
                    // no switch is pending.
                    case 1:
                        if (currentKey != null)
                        {
                            if (!Parameters.ContainsKey(currentKey))
                            {
                                parts[0] = remover.Replace(parts[0], "$1");
                                Parameters.Add(currentKey, parts[0]);
                            }

                            currentKey = null;
                        }
                        break;
                    // A bare switch such as "-NewTemplate": any pending switch becomes "true"
                    // before this one starts waiting.
                    case 2:
                        if (currentKey != null && !Parameters.ContainsKey(currentKey))
                            Parameters.Add(currentKey, "true");

                        currentKey = parts[1];
                        break;
                    // A switch with an inline value such as "-XML=x" is stored at once, so nothing
                    // stays pending.
                    case 3:
                        if (currentKey != null && !Parameters.ContainsKey(currentKey))
                            Parameters.Add(currentKey, "true");

                        currentKey = parts[1];

                        if (!Parameters.ContainsKey(currentKey))
                        {
                            parts[2] = remover.Replace(parts[2], "$1");
                            Parameters.Add(currentKey, parts[2]);
                        }

                        currentKey = null;
                        break;
                }
            }

            // A switch at the very end has no value after it, so it is recorded as "true".
            if (currentKey != null)
            {
                if (!Parameters.ContainsKey(currentKey))
                    Parameters.Add(currentKey, "true");
            }
        }

        /// <summary>
        /// Unlike the constructor, a later call replaces an existing value.
        /// </summary>
        public void AddParameter(string parameterName, string parameterValue)
        {
            if (Parameters.ContainsKey(parameterName))
                Parameters[parameterName] = parameterValue;
            else
                Parameters.Add(parameterName, parameterValue);
        }

        public string this[string Param]
        {
            get
            {
                return Parameters[Param];
            }
        }

        /// <summary>
        /// Looks up the enum name, e.g. CommandLineArgument.TempFile reads the key "TempFile".
        /// </summary>
        public string this[CommandLineArgument Param]
        {
            get
            {
                return Parameters[Param.ToString()];
            }
        }
    }
}
