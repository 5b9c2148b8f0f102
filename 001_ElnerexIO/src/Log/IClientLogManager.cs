using System.Runtime.InteropServices;
using System.Security.Permissions;
using System;

namespace Elnerex.IO.Log
{
    /// <summary>
    /// Interface for Client Log manager.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [Guid("32168F4F-749F-4fd0-AB6C-D9FCC48CDD21")]
    public interface IClientLogManager
    {
        /// <summary>
        /// Resets logging parameters.
        /// </summary>
        /// <param name="logDirectoryPath">Client Log directory path</param>
        /// <param name="isEnabled">if set to <c>true</c> [is enabled].</param>
        /// <param name="isIncludeAll">if set to <c>true</c> [is include all].</param>
        /// <param name="logLevel">Log level.</param>
        /// <param name="includedCategoryList">The included category list.</param>
        /// <param name="excludedCategoryList">The excluded category list.</param>
        [EnvironmentPermissionAttribute(SecurityAction.LinkDemand, Unrestricted = true)]
        void InitializeClientLog(
            string logDirectoryPath,
            bool isEnabled,
            bool isIncludeAll,
            LogLevel logLevel,
            IStringList includedCategoryList,
            IStringList excludedCategoryList);
    }
}
