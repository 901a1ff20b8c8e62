using System;
using System.Reflection;
using Xunit;

// WinForms under Mono is not safe with test classes on two UI threads at once.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Evdavik.Tests
{
    static class Reflect
    {
        /// <summary>Invokes the instance method of that name, public or not, declared nearest to o's own type.</summary>
        internal static object Call(object o, string method, params object[] args)
        {
            Type t = o.GetType();
            MethodInfo m = null;
            for (; m == null; t = t.BaseType)
                m = t.GetMethod(method, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly);
            return m.Invoke(o, args);
        }
    }
}
