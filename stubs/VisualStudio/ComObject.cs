// Stand-in for the COM objects of Visual Studio's automation model (EnvDTE and the command bars). Each object of
// the stand-in IDE is a ComObject; its Proxy (a RealProxy's transparent proxy) is what the add-ins get. The proxy
// casts to the interfaces the object stands for and answers a call by the object's public member of the same
// name (get_X, set_X, add_X, a method; a named property such as get_X(arg) by a method X(arg)); a member the
// object doesn't have throws NotImplementedException. The proxy's type is the object's own class, so that VB's
// late binding (which reads GetType(), under Mono the last interface a proxy of an interface was cast to) finds
// the members.
using System;
using System.Linq;
using System.Reflection;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Activation;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using System.Runtime.Remoting.Services;

namespace VisualStudioStandIn
{
    public abstract class ComObject : MarshalByRefObject
    {
        private readonly Type[] interfaces;
        private object proxy;

        /// <param name="interfaces">The interfaces it stands for; the first is the type that late binding sees.</param>
        protected ComObject(params Type[] interfaces)
        {
            this.interfaces = interfaces;
        }

        /// <summary>What the add-ins hold: casts to the interfaces and calls this object.</summary>
        public object Proxy
        {
            get { return proxy ?? (proxy = new ComProxy(this, GetType()).GetTransparentProxy()); }
        }

        /// <summary>The stand-in object behind a proxy, or null.</summary>
        public static ComObject Of(object value)
        {
            if (value == null || !RemotingServices.IsTransparentProxy(value))
                return value as ComObject;
            return (RemotingServices.GetRealProxy(value) as ComProxy)?.Target;
        }

        /// <summary>Runs before each call that reaches the object through its proxy.</summary>
        internal virtual void BeforeCall()
        {
        }

        internal static object ProxyOf(object value)
        {
            return value is ComObject o && !RemotingServices.IsTransparentProxy(value) ? o.Proxy : value;
        }

        private sealed class ComProxy : RealProxy, IRemotingTypeInfo
        {
            public readonly ComObject Target;

            public ComProxy(ComObject target, Type type) : base(type)
            {
                Target = target;
            }

            public string TypeName { get; set; }

            public bool CanCastTo(Type fromType, object o)
            {
                return Target.interfaces.Any(fromType.IsAssignableFrom) || fromType.IsInstanceOfType(Target);
            }

            public override IMessage Invoke(IMessage msg)
            {
                // The constructor of an automation server class whose ProxyAttribute handed out this proxy.
                if (msg is IConstructionCallMessage construction)
                    return EnterpriseServicesHelper.CreateConstructionReturnMessage(construction, (MarshalByRefObject)GetTransparentProxy());
                var call = (IMethodCallMessage)msg;
                object[] args = call.Args;
                try
                {
                    object result;
                    if (call.MethodBase.DeclaringType == typeof(object))
                        result = call.MethodName == "Equals" ? Of(args[0]) == Target
                            : call.MethodName == "GetHashCode" ? Target.GetHashCode()
                            : (object)Target.ToString();
                    else
                    {
                        Target.BeforeCall();
                        result = ProxyOf(Call(call.MethodName, args));
                    }
                    return new ReturnMessage(result, args, args.Length, call.LogicalCallContext, call);
                }
                catch (TargetInvocationException e)
                {
                    return new ReturnMessage(e.InnerException, call);
                }
                catch (Exception e)
                {
                    return new ReturnMessage(e, call);
                }
            }

            // The public member of the same name with the most parameters that the call fills; the call's further
            // arguments (optional ones of the interface) are dropped, a missing one is null, ref arguments are
            // handed back.
            private object Call(string name, object[] args)
            {
                MethodInfo[] methods = Target.GetType().GetMethods(BindingFlags.Public | BindingFlags.Instance);
                MethodInfo method = methods.Where(m => m.Name == name && m.GetParameters().Length <= args.Length)
                    .Concat(methods.Where(m => name.StartsWith("get_") && m.Name == name.Substring(4) && !m.IsSpecialName && m.GetParameters().Length <= args.Length))
                    .OrderByDescending(m => m.Name == name).ThenByDescending(m => m.GetParameters().Length).FirstOrDefault();
                if (method == null)
                    throw new NotImplementedException(Target.interfaces[0].Name + "." + name);
                ParameterInfo[] parameters = method.GetParameters();
                var values = new object[parameters.Length];
                for (int i = 0; i < values.Length; i++)
                {
                    ComObject target = Of(args[i]);
                    Type type = parameters[i].ParameterType.IsByRef ? parameters[i].ParameterType.GetElementType() : parameters[i].ParameterType;
                    // An optional argument left out (Type.Missing) reaches a stand-in parameter without a default as null.
                    values[i] = target != null && type.IsInstanceOfType(target) ? target
                        : args[i] == Missing.Value && !parameters[i].HasDefaultValue ? null : args[i];
                }
                object result = method.Invoke(Target, values);
                for (int i = 0; i < values.Length; i++)
                    if (parameters[i].ParameterType.IsByRef)
                        args[i] = ProxyOf(values[i]);
                return result;
            }
        }
    }
}
