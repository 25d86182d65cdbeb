// Stand-in for CSLA .NET 3.x written for this project: validation rules (Csla.Validation).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Runtime.Serialization;
using System.Text.RegularExpressions;

namespace Csla.Validation
{
    public delegate bool RuleHandler(object target, RuleArgs e);

    public enum RuleSeverity { Error, Warning, Information }

    [Serializable]
    public class RuleArgs
    {
        public RuleArgs(string propertyName) { PropertyName = propertyName; }
        public RuleArgs(string propertyName, RuleSeverity severity) : this(propertyName) { Severity = severity; }
        public string PropertyName { get; }
        public string Description { get; set; }
        public RuleSeverity Severity { get; set; } = RuleSeverity.Error;
        public override string ToString() { return PropertyName; }
    }

    [Serializable]
    public class BrokenRule
    {
        internal BrokenRule(string ruleName, string description, string property, RuleSeverity severity)
        {
            RuleName = ruleName; Description = description; Property = property; Severity = severity;
        }
        public string RuleName { get; }
        public string Description { get; }
        public string Property { get; }
        public RuleSeverity Severity { get; }
        public override string ToString() { return Description; }
    }

    [Serializable]
    public class BrokenRulesCollection : ReadOnlyCollection<BrokenRule>
    {
        internal BrokenRulesCollection(IList<BrokenRule> list) : base(list) { }
        public int ErrorCount { get { return this.Count(r => r.Severity == RuleSeverity.Error); } }
        public int WarningCount { get { return this.Count(r => r.Severity == RuleSeverity.Warning); } }
        public int InformationCount { get { return this.Count(r => r.Severity == RuleSeverity.Information); } }
        public BrokenRule GetFirstBrokenRule(string property) { return GetFirstMessage(property, RuleSeverity.Error); }
        public BrokenRule GetFirstMessage(string property, RuleSeverity severity)
        {
            return this.FirstOrDefault(r => r.Property == property && r.Severity == severity);
        }
        public string[] ToArray() { return this.Select(r => r.Description).ToArray(); }
        public override string ToString() { return string.Join(Environment.NewLine, ToArray()); }
    }

    [Serializable]
    public class ValidationException : Exception
    {
        public ValidationException() { }
        public ValidationException(string message) : base(message) { }
        public ValidationException(string message, Exception innerException) : base(message, innerException) { }
        protected ValidationException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>The rules of one business object and the rules it currently breaks.</summary>
    [Serializable]
    public class ValidationRules
    {
        private sealed class Rule
        {
            public RuleHandler Handler; public RuleArgs Args; public int Priority; public int Order; public string Name;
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
            _rules.Add(new Rule
            {
                Handler = handler, Args = args, Priority = priority, Order = _rules.Count,
                Name = "rule://" + handler.Method.Name + "/" + args.PropertyName
            });
        }

        /// <summary>When propertyName is checked, dependantPropertyName is checked too.</summary>
        public void AddDependantProperty(string propertyName, string dependantPropertyName)
        {
            List<string> list;
            if (!_dependants.TryGetValue(propertyName, out list)) _dependants[propertyName] = list = new List<string>();
            if (!list.Contains(dependantPropertyName)) list.Add(dependantPropertyName);
        }

        public void AddDependantProperty(string propertyName, string dependantPropertyName, bool isBidirectional)
        {
            AddDependantProperty(propertyName, dependantPropertyName);
            if (isBidirectional) AddDependantProperty(dependantPropertyName, propertyName);
        }

        public bool IsValid { get { return !_broken.Any(r => r.Severity == RuleSeverity.Error); } }

        public BrokenRulesCollection GetBrokenRules() { return new BrokenRulesCollection(_broken.ToList()); }

        public void CheckRules()
        {
            _broken.Clear();
            foreach (var name in _rules.Select(r => r.Args.PropertyName).Distinct().ToList()) Run(name);
        }

        public void CheckRules(string propertyName) { CheckProperty(propertyName); }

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
                try { ok = rule.Handler(_target, rule.Args); }
                catch (Exception ex)
                {
                    ok = false;
                    rule.Args.Description = (ex is System.Reflection.TargetInvocationException && ex.InnerException != null ? ex.InnerException : ex).Message;
                }
                if (ok) continue;
                _broken.Add(new BrokenRule(rule.Name, string.IsNullOrEmpty(rule.Args.Description) ? rule.Name : rule.Args.Description,
                    propertyName, rule.Args.Severity));
                if (rule.Args.Severity == RuleSeverity.Error && !failedPriority.HasValue) failedPriority = rule.Priority;
            }
        }
    }

    public static class CommonRules
    {
        [Serializable]
        public class MaxLengthRuleArgs : RuleArgs
        {
            public MaxLengthRuleArgs(string propertyName, int maxLength) : base(propertyName) { MaxLength = maxLength; }
            public int MaxLength { get; }
        }

        [Serializable]
        public class RegExRuleArgs : RuleArgs
        {
            public RegExRuleArgs(string propertyName, string regex) : this(propertyName, new Regex(regex)) { }
            public RegExRuleArgs(string propertyName, Regex regex) : base(propertyName) { RegEx = regex; }
            public Regex RegEx { get; }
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
