namespace Renlavex.SharePointIntegration.Client
{
    /// <summary>
    /// Possible list types
    /// </summary>
    public enum ListType
    {
        /// <summary>
        /// Unspecified type
        /// </summary>
        Unspecified = -1,
        /// <summary>
        /// Generic list
        /// </summary>
        GenericList = 0,
        /// <summary>
        /// Document library list. Should be used to perform 
        /// documents operations.
        /// </summary>
        DocumentLibrary = 1,
        /// <summary>
        /// Keeps value 2 taken so the types that follow keep their numbers.
        /// </summary>
        Reserved = 2,
        /// <summary>
        /// The numbers are fixed values, so members must not be renumbered or reordered.
        /// </summary>
        DiscussionBoard = 3,
        SurveyList = 4,
        IssueTrackingList = 5
    }
}
