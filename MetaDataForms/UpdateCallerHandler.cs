namespace MetaDataForms
{
    /// <summary>
    /// Signature for events that report an update back to the caller.
    /// </summary>
    public delegate void UpdateCallerHandler(object sender, UpdateCallerArgs e);

    /// <summary>
    /// The command and data a list handler reports; the same class as the tree handler's.
    /// </summary>
    public class UpdateCallerArgs : TreeViewDataHandler.UpdateCallerArgs
    {
        public UpdateCallerArgs(string command, object data) : base(command, data)
        {
        }
    }
}
