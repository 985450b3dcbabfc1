/*
 * Lists the stages that an auto-updater progress report can name, including error and no-update
 * outcomes.
 */
namespace Obnolix.ApiWrapper
{
    public enum AutoUpdaterProgressPhase
        {
            CheckingForUpdate,
            Error,
            NoUpdate,
            UpdateFound,
            DownloadingUpdate,
            Downloaded,
            ApplyingUpdate
        }
}
