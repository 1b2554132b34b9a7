using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using Torvozo.Helpers;

namespace Torvozo.Services
{
    /// <summary>
    /// Dispatches a service manager's method to the services registered with it: each service is
    /// asked, in the order of registration, through its method of the same name and parameter types.
    /// </summary>
    public static class ServicesHelper
    {
        /// <summary>
        /// The answer of the first registered service that gives one (not null); null when none does.
        /// </summary>
        public static object CallMethod(IEnumerable registeredServices, MethodBase method, params object[] parameters)
        {
            foreach (object answer in Answers(registeredServices, method, parameters))
            {
                if (answer != null)
                {
                    return answer;
                }
            }
            return null;
        }

        /// <summary>
        /// The answers of all registered services together: the elements of every list, a validation
        /// that is valid when one service finds it valid, or for any other single answer the list of
        /// the answers. Null when no service answers.
        /// </summary>
        public static object CallMethodWithUnion(IEnumerable registeredServices, MethodBase method, params object[] parameters)
        {
            List<object> answers = Answers(registeredServices, method, parameters).Where(a => a != null).ToList();
            if (answers.Count == 0)
            {
                return null;
            }
            if (answers.All(a => a is ValidationView))
            {
                return Combine(answers.Cast<ValidationView>(), true);
            }
            List<object> elements = new List<object>();
            foreach (object answer in answers)
            {
                if (answer is Array)
                {
                    elements.AddRange(((Array)answer).Cast<object>());
                }
                else
                {
                    elements.Add(answer);
                }
            }
            return ToArray(ElementType(method, answers[0]), elements);
        }

        /// <summary>
        /// What all registered services agree on: the elements found in every list (the same id for
        /// views), or a validation that is valid only when every service finds it valid. Null when no
        /// service answers.
        /// </summary>
        public static object CallMethodWithIntersection(IEnumerable registeredServices, MethodBase method, params object[] parameters)
        {
            List<object> answers = Answers(registeredServices, method, parameters).Where(a => a != null).ToList();
            if (answers.Count == 0)
            {
                return null;
            }
            if (answers.All(a => a is ValidationView))
            {
                return Combine(answers.Cast<ValidationView>(), false);
            }
            if (!answers.All(a => a is Array))
            {
                return answers[0];
            }
            List<object> elements = ((Array)answers[0]).Cast<object>().ToList();
            foreach (Array other in answers.Skip(1))
            {
                List<object> otherElements = other.Cast<object>().ToList();
                elements = elements.Where(e => otherElements.Any(o => AreSame(e, o))).ToList();
            }
            return ToArray(answers[0].GetType().GetElementType(), elements);
        }

        /// <summary>
        /// Traces that a default service was called whose method no provider implements.
        /// </summary>
        public static void TraceMethodNotImplemented(MethodBase method)
        {
            TraceHelper.Write(string.Format("Method not implemented: {0}.{1}", method.DeclaringType == null ? string.Empty : method.DeclaringType.FullName, method.Name), TraceLevel.Warning);
        }

        private static IEnumerable<object> Answers(IEnumerable registeredServices, MethodBase method, object[] parameters)
        {
            if (registeredServices == null)
            {
                yield break;
            }
            Type[] parameterTypes = method.GetParameters().Select(p => p.ParameterType).ToArray();
            // A copy, so a service may register others while it is called.
            foreach (object service in registeredServices.Cast<object>().ToList())
            {
                MethodInfo target = FindMethod(service, method.Name, parameterTypes);
                if (target == null)
                {
                    continue;
                }
                object answer;
                try
                {
                    answer = target.Invoke(service, parameters);
                }
                catch (TargetInvocationException exception)
                {
                    ExceptionDispatchInfo.Capture(exception.InnerException).Throw();
                    throw;
                }
                yield return answer;
            }
        }

        /// <summary>
        /// The service's method of that name and parameter types: the public one of its class, or
        /// one of its interfaces (implemented under another name or explicitly).
        /// </summary>
        private static MethodInfo FindMethod(object service, string name, Type[] parameterTypes)
        {
            Type type = service.GetType();
            MethodInfo method = type.GetMethod(name, BindingFlags.Public | BindingFlags.Instance, null, parameterTypes, null);
            if (method != null)
            {
                return method;
            }
            foreach (Type implemented in type.GetInterfaces())
            {
                method = implemented.GetMethod(name, parameterTypes);
                if (method != null)
                {
                    return method;
                }
            }
            return null;
        }

        private static ValidationView Combine(IEnumerable<ValidationView> validations, bool validWhenOneIs)
        {
            List<ValidationView> all = validations.ToList();
            bool value = validWhenOneIs ? all.Any(v => v.Value) : all.All(v => v.Value);
            string[] messages = all.Where(v => v.Value == value && !string.IsNullOrEmpty(v.Message)).Select(v => v.Message).Distinct().ToArray();
            return new ValidationView(value, string.Join(Environment.NewLine, messages));
        }

        private static Type ElementType(MethodBase method, object firstAnswer)
        {
            MethodInfo methodInfo = method as MethodInfo;
            Type returnType = (methodInfo == null) ? firstAnswer.GetType() : methodInfo.ReturnType;
            return returnType.IsArray ? returnType.GetElementType() : returnType;
        }

        private static Array ToArray(Type elementType, List<object> elements)
        {
            Array result = Array.CreateInstance(elementType, elements.Count);
            for (int i = 0; i < elements.Count; i++)
            {
                result.SetValue(elements[i], i);
            }
            return result;
        }

        private static bool AreSame(object first, object second)
        {
            BaseView firstView = first as BaseView;
            BaseView secondView = second as BaseView;
            if (firstView != null && secondView != null && firstView.Id != null)
            {
                return firstView.GetType() == secondView.GetType() && firstView.Id == secondView.Id;
            }
            return object.Equals(first, second);
        }
    }
}
