// Stands in for Android's Android.Runtime (Mono.Android): the binding attributes and handles the code names.
using System;

namespace Android.Runtime
{
    [AttributeUsage(AttributeTargets.Parameter | AttributeTargets.ReturnValue)]
    public sealed class GeneratedEnumAttribute : Attribute
    {
    }

    public enum JniHandleOwnership
    {
        DoNotTransfer = 0,
        TransferLocalRef = 1,
        TransferGlobalRef = 2
    }

    public static class ResourceIdManager
    {
        // The resource ids are compiled in as constants here: no library ids are renumbered at start.
        public static void UpdateIdValues()
        {
        }
    }
}
