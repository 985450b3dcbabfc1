namespace Obnolix.ApiWrapper
{
    /// <summary>
    /// This event is raised when a request is about to be performed to the 
    /// service this contains the query text and the specific http handler. The owner of 
    /// this event should then provide all the proper information about an authenticated 
    /// request.
    /// </summary>
    public delegate void InitializeRequestEventHandler(object sender, InitializeRequestEventArgs args);
    /// <summary>
    /// Raised to report progress; what the args carry is defined by ProgressEventArgs.
    /// </summary>
    public delegate void ProgressEventHandler(object sender, ProgressEventArgs args); 
}
