// Stand-in for CSLA .NET 3.x written for this project: principal base class (Csla.Security).
using System;
using System.Security.Principal;

namespace Csla.Security
{
    [Serializable]
    public class BusinessPrincipalBase : IPrincipal
    {
        private readonly IIdentity _identity;

        protected BusinessPrincipalBase(IIdentity identity) { _identity = identity; }

        public virtual IIdentity Identity { get { return _identity; } }

        /// <summary>No roles by default; subclasses answer from their identity.</summary>
        public virtual bool IsInRole(string role) { return false; }
    }

    /// <summary>Thrown for a refused operation; code importing Csla writes it as Security.SecurityException.</summary>
    public class SecurityException : System.Security.SecurityException
    {
        public SecurityException(string message) : base(message) { }
    }
}
