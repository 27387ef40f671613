using System;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Configuration;

namespace Sysazo.Incentive.Web.UI.Managers
{
    /// <summary>
    /// The MacroManager is responsible for running the macros.
    /// </summary>
    public class MacroManager
    {
        /// <summary>
        /// Runs the Macros on the Content depending on the configuration.
        /// </summary>
        public static void Run(Content currentContent)
        {
            foreach (MacroConfiguration macro in IncentiveConfiguration.Current.Macros)
            {
                IMacro instance;
                try
                {
                    instance = (IMacro)Activator.CreateInstance(Type.GetType(macro.Type));
                }
                catch (Exception)
                {
                    throw;
                }
                
                instance.Render(currentContent);
            }
        }
    }
}
