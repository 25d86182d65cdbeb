// Stand-in for CSLA .NET 3.x written for this project: validation rules (Csla.Validation).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text.RegularExpressions;

namespace Csla.Validation
{
    public delegate bool RuleHandler(object target, RuleArgs e);

    public class RuleArgs
    {
        public RuleArgs(string propertyName) { PropertyName = propertyName; }
        public string PropertyName { get; }
        public string Description { get; set; }
    }

    [Serializable]
    public class BrokenRule
    {
        internal BrokenRule(string description, string property) { Description = description; Property = property; }
        /// <summary>
        /// Both properties are internal here, so code outside the stub cannot read them. CSLA's
        /// BrokenRule exposes Description and Property publicly, together with the rule name and a
        /// severity.
        /// </summary>
        internal string Description { get; }
        internal string Property { get; }
    }

    public class BrokenRulesCollection : ReadOnlyCollection<BrokenRule>
    {
        internal BrokenRulesCollection(IList<BrokenRule> list) : base(list) { }
        public override string ToString() { return string.Join(Environment.NewLine, this.Select(r => r.Description)); }
    }

    public class ValidationException : Exception
    {
        public ValidationException(string message) : base(message) { }
    }

    /// <summary>The rules of one business object and the rules it currently breaks.</summary>
    [Serializable]
    public class ValidationRules
    {
        private sealed class Rule
        {
            public RuleHandler Handler; public RuleArgs Args; public int Priority; public int Order;
        }

        [NonSerialized] private object _target;
        [NonSerialized] private List<Rule> _rules;
        [NonSerialized] private Dictionary<string, List<string>> _dependants;
        private List<BrokenRule> _broken = new List<BrokenRule>();

        internal ValidationRules(object target) { Attach(target); }

        /// <summary>False after deserialization, until the owner attaches itself and adds its rules again.</summary>
        internal bool IsAttached { get { return _rules != null; } }

        internal void Attach(object target)
        {
            _target = target;
            _rules = new List<Rule>();
            _dependants = new Dictionary<string, List<string>>();
        }

        internal List<BrokenRule> BrokenList
        {
            get { return _broken; }
            set { _broken = value ?? new List<BrokenRule>(); }
        }

        public void AddRule(RuleHandler handler, string propertyName) { AddRule(handler, new RuleArgs(propertyName), 0); }
        public void AddRule(RuleHandler handler, string propertyName, int priority) { AddRule(handler, new RuleArgs(propertyName), priority); }
        public void AddRule(RuleHandler handler, RuleArgs args) { AddRule(handler, args, 0); }
        public void AddRule(RuleHandler handler, RuleArgs args, int priority)
        {
            if (handler == null) throw new ArgumentNullException(nameof(handler));
            if (args == null) throw new ArgumentNullException(nameof(args));
            _rules.Add(new Rule { Handler = handler, Args = args, Priority = priority, Order = _rules.Count });
        }

        /// <summary>When propertyName is checked, dependantPropertyName is checked too.</summary>
        public void AddDependantProperty(string propertyName, string dependantPropertyName)
        {
            List<string> list;
            if (!_dependants.TryGetValue(propertyName, out list)) _dependants[propertyName] = list = new List<string>();
            if (!list.Contains(dependantPropertyName)) list.Add(dependantPropertyName);
        }

        internal bool IsValid { get { return _broken.Count == 0; } }

        internal BrokenRulesCollection GetBrokenRules() { return new BrokenRulesCollection(_broken.ToList()); }

        public void CheckRules()
        {
            _broken.Clear();
            foreach (var name in _rules.Select(r => r.Args.PropertyName).Distinct().ToList()) Run(name);
        }

        /// <summary>Checks the property and its dependants; returns the names checked.</summary>
        internal List<string> CheckProperty(string propertyName)
        {
            var names = new List<string> { propertyName };
            List<string> deps;
            if (_dependants.TryGetValue(propertyName, out deps))
                names.AddRange(deps.Where(d => !names.Contains(d)));
            foreach (var n in names) Run(n);
            return names;
        }

        private void Run(string propertyName)
        {
            _broken.RemoveAll(b => b.Property == propertyName);
            int? failedPriority = null;
            foreach (var rule in _rules.Where(r => r.Args.PropertyName == propertyName).OrderBy(r => r.Priority).ThenBy(r => r.Order).ToList())
            {
                // Once a rule fails, rules of a later priority for the same property are not run.
                if (failedPriority.HasValue && rule.Priority > failedPriority.Value) break;
                bool ok;
                // Here a rule that throws becomes a broken rule carrying the exception's message.
                // CSLA's ValidationRules instead throws a ValidationException that wraps the
                // rule's exception.
                try { ok = rule.Handler(_target, rule.Args); }
                catch (Exception ex)
                {
                    ok = false;
                    rule.Args.Description = (ex is System.Reflection.TargetInvocationException && ex.InnerException != null ? ex.InnerException : ex).Message;
                }
                if (ok) continue;
                _broken.Add(new BrokenRule(rule.Args.Description ?? string.Empty, propertyName));
                if (!failedPriority.HasValue) failedPriority = rule.Priority;
            }
        }
    }

    public static class CommonRules
    {
        public class MaxLengthRuleArgs : RuleArgs
        {
            public MaxLengthRuleArgs(string propertyName, int maxLength) : base(propertyName) { MaxLength = maxLength; }
            internal int MaxLength { get; }
        }

        public class RegExRuleArgs : RuleArgs
        {
            public RegExRuleArgs(string propertyName, string regex) : base(propertyName) { RegEx = new Regex(regex); }
            internal Regex RegEx { get; }
        }

        private static string Text(object target, RuleArgs e)
        {
            return Convert.ToString(Core.Utilities.GetMemberValue(target, e.PropertyName)) ?? string.Empty;
        }

        public static bool StringRequired(object target, RuleArgs e)
        {
            if (Text(target, e).Length > 0) return true;
            e.Description = string.Format("{0} required", e.PropertyName);
            return false;
        }

        public static bool StringMaxLength(object target, RuleArgs e)
        {
            int max = ((MaxLengthRuleArgs)e).MaxLength;
            if (Text(target, e).Length <= max) return true;
            e.Description = string.Format("{0} can not exceed {1} characters", e.PropertyName, max);
            return false;
        }

        public static bool RegExMatch(object target, RuleArgs e)
        {
            if (((RegExRuleArgs)e).RegEx.IsMatch(Text(target, e))) return true;
            e.Description = string.Format("{0} does not match regular expression", e.PropertyName);
            return false;
        }
    }
}
