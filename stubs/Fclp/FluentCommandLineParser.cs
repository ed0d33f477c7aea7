// Stand-in for Fclp (FluentCommandLineParser; the package is not served): the members the job runner
// calls (010 Program.cs), written from that caller. Options are set up with a short and a long name;
// Parse reads "-u value", "--uniqueid value", "-u=value" or "--uniqueid:value", converts the value
// to the option's type and hands it to the option's callback. Words that follow no option (such as
// the program's own path, which the runner passes first) are ignored, and so are unknown options.
// A required option that is missing, an option given without a value, or a value that does not
// convert, is an error of the result.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace Fclp
{
    /// <summary>The outcome of a parse.</summary>
    public interface ICommandLineParserResult
    {
        bool HasErrors { get; }

        /// <summary>One line for each error, empty when there is none.</summary>
        string ErrorText { get; }
    }

    /// <summary>An option being set up.</summary>
    public interface ICommandLineOptionFluent<T>
    {
        ICommandLineOptionFluent<T> Callback(Action<T> callback);
        ICommandLineOptionFluent<T> Required();
        ICommandLineOptionFluent<T> WithDescription(string description);
    }

    public class FluentCommandLineParser
    {
        private readonly List<IOption> _options = new List<IOption>();

        public ICommandLineOptionFluent<T> Setup<T>(char shortOption, string longOption)
        {
            var option = new Option<T>(shortOption.ToString(), longOption);
            _options.Add(option);
            return option;
        }

        public ICommandLineParserResult Parse(string[] args)
        {
            var errors = new List<string>();
            var given = new HashSet<IOption>();
            for (int i = 0; i < args.Length; i++)
            {
                string arg = args[i];
                IOption option;
                if (arg.StartsWith("--") && arg.Length > 2)
                    option = Find(arg.Substring(2), o => o.LongName);
                else if (arg.StartsWith("-") && arg.Length > 1)
                    option = Find(arg.Substring(1), o => o.ShortName);
                else
                    continue;
                if (option == null)
                    continue;

                string name = arg.TrimStart('-');
                int sep = name.IndexOfAny(new[] { '=', ':' });
                string value = null;
                if (sep >= 0)
                    value = name.Substring(sep + 1);
                else if (i + 1 < args.Length && !args[i + 1].StartsWith("-"))
                    value = args[++i];

                given.Add(option);
                if (value == null)
                    errors.Add($"Option '{option}' needs a value.");
                else if (!option.Bind(value))
                    errors.Add($"Option '{option}' cannot take the value '{value}'.");
            }
            foreach (var option in _options.Where(o => o.IsRequired && !given.Contains(o)))
                errors.Add($"Option '{option}' is required: {option.Description}");
            return new ParserResult(errors);
        }

        private IOption Find(string text, Func<IOption, string> name)
        {
            int sep = text.IndexOfAny(new[] { '=', ':' });
            if (sep >= 0) text = text.Substring(0, sep);
            return _options.FirstOrDefault(o => name(o) == text);
        }

        private interface IOption
        {
            string ShortName { get; }
            string LongName { get; }
            bool IsRequired { get; }
            string Description { get; }
            bool Bind(string value);
        }

        private sealed class Option<T> : IOption, ICommandLineOptionFluent<T>
        {
            private Action<T> _callback;

            public Option(string shortName, string longName)
            {
                ShortName = shortName;
                LongName = longName;
            }

            public string ShortName { get; }
            public string LongName { get; }
            public bool IsRequired { get; private set; }
            public string Description { get; private set; }

            public ICommandLineOptionFluent<T> Callback(Action<T> callback) { _callback = callback; return this; }
            public ICommandLineOptionFluent<T> Required() { IsRequired = true; return this; }
            public ICommandLineOptionFluent<T> WithDescription(string description) { Description = description; return this; }

            public bool Bind(string value)
            {
                T converted;
                try
                {
                    converted = (T)TypeDescriptor.GetConverter(typeof(T)).ConvertFromInvariantString(value);
                }
                catch (Exception)
                {
                    return false;
                }
                // The callback's own exceptions reach the caller of Parse.
                _callback?.Invoke(converted);
                return true;
            }

            public override string ToString() => $"{ShortName}:{LongName}";
        }

        private sealed class ParserResult : ICommandLineParserResult
        {
            private readonly List<string> _errors;

            public ParserResult(List<string> errors) => _errors = errors;

            public bool HasErrors => _errors.Count > 0;
            public string ErrorText => string.Join(Environment.NewLine, _errors);
        }
    }
}
