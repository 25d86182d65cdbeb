// Stand-in for CSLA .NET 3.x written for this project: local data portal and application context.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Security.Principal;
using System.Threading;
using Csla.Core;

namespace Csla
{
    public enum DataPortalOperations { Create, Fetch, Update, Delete, Execute }

    public class DataPortalEventArgs : EventArgs
    {
        public DataPortalEventArgs(DataPortalOperations operation, Type objectType, object criteria)
        {
            Operation = operation; ObjectType = objectType; Criteria = criteria;
        }
        public DataPortalOperations Operation { get; }
        public Type ObjectType { get; }
        public object Criteria { get; }
    }

    /// <summary>Wraps an exception thrown by a data-portal method; Message is the original's.</summary>
    [Serializable]
    public class DataPortalException : Exception
    {
        [NonSerialized] private readonly object _businessObject;

        public DataPortalException(string message, Exception innerException, object businessObject)
            : base(message, innerException) { _businessObject = businessObject; }
        protected DataPortalException(SerializationInfo info, StreamingContext context) : base(info, context) { }

        public object BusinessObject { get { return _businessObject; } }
        public Exception BusinessException { get { return InnerException; } }
    }

    /// <summary>Runs every data-portal call in process, finding DataPortal_XYZ methods by reflection.</summary>
    public static class DataPortal
    {
        private const BindingFlags All = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly;

        public static T Create<T>() { return (T)Create(typeof(T), null); }
        public static T Create<T>(object criteria) { return (T)Create(typeof(T), criteria); }
        public static object Create(Type objectType, object criteria)
        {
            return Run(objectType, null, "DataPortal_Create", criteria, DataPortalOperations.Create,
                o => (o as IPortalTarget)?.MarkNewByPortal());
        }

        public static T Fetch<T>() { return (T)Fetch(typeof(T), null); }
        public static T Fetch<T>(object criteria) { return (T)Fetch(typeof(T), criteria); }
        public static object Fetch(Type objectType, object criteria)
        {
            return Run(objectType, null, "DataPortal_Fetch", criteria, DataPortalOperations.Fetch,
                o => (o as IPortalTarget)?.MarkOldByPortal());
        }

        /// <summary>Deletes by criteria; the object type comes from CriteriaBase.ObjectType or the class the criteria is nested in.</summary>
        public static void Delete(object criteria)
        {
            if (criteria == null) throw new ArgumentNullException(nameof(criteria));
            Type type = (criteria as CriteriaBase)?.ObjectType ?? criteria.GetType().DeclaringType;
            if (type == null || type.ContainsGenericParameters)
                throw new ArgumentException("Can not tell the business object type from criteria " + criteria.GetType().FullName + ".");
            Run(type, null, "DataPortal_Delete", criteria, DataPortalOperations.Delete, null);
        }

        public static T Update<T>(T obj)
        {
            if (obj == null) throw new ArgumentNullException(nameof(obj));
            var target = obj as IPortalTarget;
            if (target != null)
                Run(obj.GetType(), obj, null, null, DataPortalOperations.Update, o => target.UpdateByPortal());
            else if (obj is CommandBase)
                Run(obj.GetType(), obj, null, null, DataPortalOperations.Execute, o => ((CommandBase)o).ExecuteByPortal());
            else
                Run(obj.GetType(), obj, "DataPortal_Update", null, DataPortalOperations.Update, null);
            return obj;
        }

        public static T Execute<T>(T command) where T : CommandBase
        {
            if (command == null) throw new ArgumentNullException(nameof(command));
            Run(command.GetType(), command, null, null, DataPortalOperations.Execute, o => ((CommandBase)o).ExecuteByPortal());
            return command;
        }

        private static object Run(Type type, object obj, string method, object criteria, DataPortalOperations op, Action<object> action)
        {
            var e = new DataPortalEventArgs(op, type, criteria);
            try
            {
                if (obj == null) obj = Activator.CreateInstance(type, true);
            }
            catch (Exception ex) { throw Wrap(ex, null); }
            try
            {
                CallHook(obj, "DataPortal_OnDataPortalInvoke", e);
                if (method != null)
                {
                    MethodInfo m = FindMethod(type, method, criteria?.GetType());
                    if (m == null)
                        throw new MissingMethodException(type.FullName + " has no " + method + " method for criteria "
                            + (criteria == null ? "(none)" : criteria.GetType().FullName) + ".");
                    Invoke(obj, m, m.GetParameters().Length == 0 ? null : new[] { criteria });
                }
                action?.Invoke(obj);
                CallHook(obj, "DataPortal_OnDataPortalInvokeComplete", e);
                return obj;
            }
            catch (Exception ex)
            {
                ex = Unwrap(ex);
                try { CallHook(obj, "DataPortal_OnDataPortalException", e, ex); } catch { }
                throw Wrap(ex, obj);
            }
        }

        private static Exception Unwrap(Exception ex)
        {
            while (ex is TargetInvocationException && ex.InnerException != null) ex = ex.InnerException;
            return ex;
        }

        private static Exception Wrap(Exception ex, object obj)
        {
            ex = Unwrap(ex);
            if (ex is DataPortalException) return ex;
            return new DataPortalException(ex.Message, ex, obj);
        }

        private static void Invoke(object obj, MethodInfo m, object[] args)
        {
            try { m.Invoke(obj, args); }
            catch (TargetInvocationException tie) when (tie.InnerException != null)
            {
                System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(tie.InnerException).Throw();
            }
        }

        private static void CallHook(object obj, string name, params object[] args)
        {
            for (Type t = obj.GetType(); t != null; t = t.BaseType)
            {
                var m = t.GetMethods(All).FirstOrDefault(x => x.Name == name && x.GetParameters().Length == args.Length);
                if (m != null) { Invoke(obj, m, args); return; }
            }
        }

        /// <summary>The method whose one parameter best fits the criteria type: exact, then assignable (most derived), then object.</summary>
        internal static MethodInfo FindMethod(Type type, string name, Type criteriaType)
        {
            var all = new List<MethodInfo>();
            for (Type t = type; t != null; t = t.BaseType)
                all.AddRange(t.GetMethods(All).Where(m => m.Name == name && !m.IsGenericMethodDefinition));
            var one = all.Where(m => m.GetParameters().Length == 1).ToList();
            Func<MethodInfo, Type> p = m => m.GetParameters()[0].ParameterType;
            if (criteriaType == null)
                return all.FirstOrDefault(m => m.GetParameters().Length == 0)
                    ?? one.FirstOrDefault(m => p(m) == typeof(object));
            return one.FirstOrDefault(m => p(m) == criteriaType)
                ?? one.Where(m => p(m) != typeof(object) && p(m).IsAssignableFrom(criteriaType))
                      .OrderByDescending(m => Depth(p(m))).FirstOrDefault()
                ?? one.FirstOrDefault(m => p(m) == typeof(object));
        }

        private static int Depth(Type t)
        {
            int d = 0;
            for (; t != null; t = t.BaseType) d++;
            return d;
        }
    }

    public static class ApplicationContext
    {
        public enum ExecutionLocations { Client, Server, Silverlight }

        private static IPrincipal _user;
        private static readonly HybridDictionary _clientContext = new HybridDictionary();
        private static readonly HybridDictionary _globalContext = new HybridDictionary();
        private static readonly HybridDictionary _localContext = new HybridDictionary();

        /// <summary>The process-wide user of this WinForms client; unauthenticated until a login sets it.</summary>
        public static IPrincipal User
        {
            get { return _user ?? (_user = new GenericPrincipal(new GenericIdentity(string.Empty), new string[0])); }
            set
            {
                _user = value;
                Thread.CurrentPrincipal = value;
            }
        }

        public static HybridDictionary ClientContext { get { return _clientContext; } }
        public static HybridDictionary GlobalContext { get { return _globalContext; } }
        public static HybridDictionary LocalContext { get { return _localContext; } }

        /// <summary>The data portal runs in process, so code always runs on the client.</summary>
        public static ExecutionLocations ExecutionLocation { get { return ExecutionLocations.Client; } }
    }
}
