using System.Configuration;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Web;

namespace System.Runtime.CompilerServices
{
    [AttributeUsage(AttributeTargets.Method)]
    sealed class ModuleInitializerAttribute : Attribute { }
}

namespace Sysazo.Incentive.Tests
{
    static class AssemblySetup
    {
        /// <summary>
        /// Outside a web host, Mono's HttpRuntime (which the managers use for their cache) turns
        /// ConfigurationManager over to web configuration, which then finds neither the incentive
        /// section nor the connection string of App.config. The tests keep App.config's.
        /// </summary>
        [ModuleInitializer]
        internal static void KeepAppConfig()
        {
            FieldInfo system = typeof(ConfigurationManager).GetField("configSystem", BindingFlags.Static | BindingFlags.NonPublic);
            FieldInfo factory = typeof(ConfigurationManager).GetField("configFactory", BindingFlags.Static | BindingFlags.NonPublic);
            ConfigurationManager.GetSection("incentive");
            object appSystem = system.GetValue(null), appFactory = factory.GetValue(null);
            RuntimeHelpers.RunClassConstructor(typeof(HttpRuntime).TypeHandle);
            system.SetValue(null, appSystem);
            factory.SetValue(null, appFactory);
        }
    }
}
