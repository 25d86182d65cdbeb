// Stand-in for CSLA .NET 3.x written for this project: local data portal and application context.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Reflection;
using System.Security.Principal;
using System.Threading;
using Csla.Core;

namespace Csla
{
    /// <summary>Wraps an exception thrown by a data-portal method; Message is the original's.</summary>
    internal class DataPortalException : Exception
    {
        public DataPortalException(string message, Exception innerException) : base(message, innerException) { }
    }

    /// <summary>Runs every data-portal call in process, finding DataPortal_XYZ methods by reflection.</summary>
    public static class DataPortal
    {
        private const BindingFlags All = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly;

        public static T Create<T>(object criteria)
        {
            return (T)Run(typeof(T), null, "DataPortal_Create", criteria, o => (o as IPortalTarget)?.MarkNewByPortal());
        }

        public static T Fetch<T>(object criteria)
        {
            return (T)Run(typeof(T), null, "DataPortal_Fetch", criteria, o => (o as IPortalTarget)?.MarkOldByPortal());
        }

        /// <summary>Deletes by criteria; the object type is the class the criteria is nested in.</summary>
        public static void Delete(object criteria)
        {
            // Only the class that nests the criteria is tried. CSLA also takes the object type
            // from a criteria object derived from CriteriaBase.
            Type type = criteria.GetType().DeclaringType;
            if (type == null)
                throw new ArgumentException("Can not tell the business object type from criteria " + criteria.GetType().FullName + ".");
            Run(type, null, "DataPortal_Delete", criteria, null);
        }

        internal static T Update<T>(T obj)
        {
            Run(obj.GetType(), obj, null, null, o => ((IPortalTarget)o).UpdateByPortal());
            return obj;
        }

        public static T Execute<T>(T command) where T : CommandBase
        {
            Run(command.GetType(), command, null, null, o => ((CommandBase)o).ExecuteByPortal());
            return command;
        }

        private static object Run(Type type, object obj, string method, object criteria, Action<object> action)
        {
            try
            {
                if (obj == null) obj = Activator.CreateInstance(type, true);
            }
            catch (Exception ex) { throw Wrap(ex); }
            try
            {
                if (method != null)
                {
                    MethodInfo m = FindMethod(type, method, criteria.GetType());
                    if (m == null)
                        throw new MissingMethodException(type.FullName + " has no " + method + " method for criteria "
                            + criteria.GetType().FullName + ".");
                    m.Invoke(obj, new[] { criteria });
                }
                action?.Invoke(obj);
                return obj;
            }
            catch (Exception ex) { throw Wrap(ex); }
        }

        private static Exception Wrap(Exception ex)
        {
            while (ex is TargetInvocationException && ex.InnerException != null) ex = ex.InnerException;
            if (ex is DataPortalException) return ex;
            // CSLA's DataPortalException is public and exposes the original exception as
            // BusinessException. This one is internal, so code outside the stub can catch it only
            // as Exception.
            return new DataPortalException(ex.Message, ex);
        }

        /// <summary>The one-parameter method taking exactly the criteria type, else the one taking object.</summary>
        private static MethodInfo FindMethod(Type type, string name, Type criteriaType)
        {
            var one = new List<MethodInfo>();
            for (Type t = type; t != null; t = t.BaseType)
                one.AddRange(t.GetMethods(All).Where(m => m.Name == name && !m.IsGenericMethodDefinition && m.GetParameters().Length == 1));
            Func<MethodInfo, Type> p = m => m.GetParameters()[0].ParameterType;
            return one.FirstOrDefault(m => p(m) == criteriaType) ?? one.FirstOrDefault(m => p(m) == typeof(object));
        }
    }

    public static class ApplicationContext
    {
        private static IPrincipal _user;
        private static readonly HybridDictionary _clientContext = new HybridDictionary();

        /// <summary>The process-wide user of this WinForms client; unauthenticated until a login sets it.</summary>
        public static IPrincipal User
        {
            // CSLA reads Thread.CurrentPrincipal outside ASP.NET. This getter reads its own field,
            // so a principal assigned straight to the thread is not seen here, and before any set
            // it returns an unauthenticated GenericPrincipal.
            get { return _user ?? (_user = new GenericPrincipal(new GenericIdentity(string.Empty), new string[0])); }
            set
            {
                _user = value;
                Thread.CurrentPrincipal = value;
            }
        }

        public static HybridDictionary ClientContext { get { return _clientContext; } }
    }
}
