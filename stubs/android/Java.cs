// Stands in for the Java bindings (Mono.Android): Java.Lang's object, boxed int and boolean, @Override, and Java.Util.Arrays.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Java.Lang
{
    /// <summary>
    /// No Java peer or Handle sits behind this stub, whereas Mono.Android's Object wraps a JNI
    /// reference.
    /// </summary>
    public class Object
    {
        public static implicit operator Object(int value) => new Integer(value);
    }

    public sealed class Integer : Object
    {
        readonly int value;

        public Integer(int initValue)
        {
            value = initValue;
        }

        public int IntValue() => value;
    }

    public sealed class Boolean : Object
    {
        readonly bool value;

        public Boolean(bool initValue)
        {
            value = initValue;
        }

        public bool BooleanValue() => value;
    }

    [AttributeUsage(AttributeTargets.Method)]
    public sealed class OverrideAttribute : Attribute
    {
    }
}

namespace Java.Util
{
    public static class Arrays
    {
        public static IList AsList(params Java.Lang.Object[] a) => new List<Java.Lang.Object>(a);
    }
}
