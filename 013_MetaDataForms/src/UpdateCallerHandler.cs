namespace MetaDataForms
{
    /// <summary>
    /// Signature for events that report an update back to the caller.
    /// </summary>
    public delegate void UpdateCallerHandler(object sender, UpdateCallerArgs e);
}
