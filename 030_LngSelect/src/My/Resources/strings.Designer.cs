namespace LngSelect.My.Resources
{
    using System.Globalization;
    using System.Resources;

    /// <summary>
    /// Strongly typed access to the strings resource (My/Resources/strings.resx, German in
    /// strings.de.resx). Culture is set by LocalisationDb when the language is loaded.
    /// </summary>
    public class strings
    {
        private static ResourceManager resourceMan;
        private static CultureInfo resourceCulture;

        internal strings()
        {
        }

        public static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new ResourceManager("LngSelect.My.Resources.strings", typeof(strings).Assembly);
                }
                return resourceMan;
            }
        }

        public static CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        public static string AssignPatent { get { return ResourceManager.GetString("AssignPatent", resourceCulture); } }
        public static string DocNo { get { return ResourceManager.GetString("DocNo", resourceCulture); } }
        public static string DocumentComment { get { return ResourceManager.GetString("DocumentComment", resourceCulture); } }
        public static string Next { get { return ResourceManager.GetString("Next", resourceCulture); } }
        public static string OppositionDate { get { return ResourceManager.GetString("OppositionDate", resourceCulture); } }
        public static string Previous { get { return ResourceManager.GetString("Previous", resourceCulture); } }
        public static string QuestionSaveInput { get { return ResourceManager.GetString("QuestionSaveInput", resourceCulture); } }
        public static string ResultSet { get { return ResourceManager.GetString("ResultSet", resourceCulture); } }
        public static string WorkFlowHistory { get { return ResourceManager.GetString("WorkFlowHistory", resourceCulture); } }
        public static string about { get { return ResourceManager.GetString("about", resourceCulture); } }
        public static string @abstract { get { return ResourceManager.GetString("abstract", resourceCulture); } }
        public static string actionAddStatusComment { get { return ResourceManager.GetString("actionAddStatusComment", resourceCulture); } }
        public static string actionAppendToFolder { get { return ResourceManager.GetString("actionAppendToFolder", resourceCulture); } }
        public static string actionAppendToResult { get { return ResourceManager.GetString("actionAppendToResult", resourceCulture); } }
        public static string actionAssignToTask { get { return ResourceManager.GetString("actionAssignToTask", resourceCulture); } }
        public static string actionSendMail { get { return ResourceManager.GetString("actionSendMail", resourceCulture); } }
        public static string actionSetAddField { get { return ResourceManager.GetString("actionSetAddField", resourceCulture); } }
        public static string activities { get { return ResourceManager.GetString("activities", resourceCulture); } }
        public static string add { get { return ResourceManager.GetString("add", resourceCulture); } }
        public static string addOriginalNamesToSearch { get { return ResourceManager.GetString("addOriginalNamesToSearch", resourceCulture); } }
        public static string addToSearch { get { return ResourceManager.GetString("addToSearch", resourceCulture); } }
        public static string additionalFields { get { return ResourceManager.GetString("additionalFields", resourceCulture); } }
        public static string administration { get { return ResourceManager.GetString("administration", resourceCulture); } }
        public static string advancedEvaluation { get { return ResourceManager.GetString("advancedEvaluation", resourceCulture); } }
        public static string allFoundResults { get { return ResourceManager.GetString("allFoundResults", resourceCulture); } }
        public static string allUsers { get { return ResourceManager.GetString("allUsers", resourceCulture); } }
        public static string analysis { get { return ResourceManager.GetString("analysis", resourceCulture); } }
        public static string anyUser { get { return ResourceManager.GetString("anyUser", resourceCulture); } }
        public static string anyUserAllOrganisationUnit { get { return ResourceManager.GetString("anyUserAllOrganisationUnit", resourceCulture); } }
        public static string appNo { get { return ResourceManager.GetString("appNo", resourceCulture); } }
        public static string append { get { return ResourceManager.GetString("append", resourceCulture); } }
        public static string applicant { get { return ResourceManager.GetString("applicant", resourceCulture); } }
        public static string applicantGrouping { get { return ResourceManager.GetString("applicantGrouping", resourceCulture); } }
        public static string applicantRelation { get { return ResourceManager.GetString("applicantRelation", resourceCulture); } }
        public static string applicationDateNumber { get { return ResourceManager.GetString("applicationDateNumber", resourceCulture); } }
        public static string applicationNumber { get { return ResourceManager.GetString("applicationNumber", resourceCulture); } }
        public static string areYouSure { get { return ResourceManager.GetString("areYouSure", resourceCulture); } }
        public static string ascending { get { return ResourceManager.GetString("ascending", resourceCulture); } }
        public static string assign { get { return ResourceManager.GetString("assign", resourceCulture); } }
        public static string assignEditTask { get { return ResourceManager.GetString("assignEditTask", resourceCulture); } }
        public static string assignToFolder { get { return ResourceManager.GetString("assignToFolder", resourceCulture); } }
        public static string assignmentDate { get { return ResourceManager.GetString("assignmentDate", resourceCulture); } }
        public static string autoPage { get { return ResourceManager.GetString("autoPage", resourceCulture); } }
        public static string autoPageEverySeconds { get { return ResourceManager.GetString("autoPageEverySeconds", resourceCulture); } }
        public static string autologin { get { return ResourceManager.GetString("autologin", resourceCulture); } }
        public static string automaticLegalStatusServiceValidUntil { get { return ResourceManager.GetString("automaticLegalStatusServiceValidUntil", resourceCulture); } }
        public static string autosearch_12h { get { return ResourceManager.GetString("autosearch_12h", resourceCulture); } }
        public static string autosearch_2weekly { get { return ResourceManager.GetString("autosearch_2weekly", resourceCulture); } }
        public static string autosearch_3h { get { return ResourceManager.GetString("autosearch_3h", resourceCulture); } }
        public static string autosearch_afterupdate { get { return ResourceManager.GetString("autosearch_afterupdate", resourceCulture); } }
        public static string autosearch_confirmDelete { get { return ResourceManager.GetString("autosearch_confirmDelete", resourceCulture); } }
        public static string autosearch_daily { get { return ResourceManager.GetString("autosearch_daily", resourceCulture); } }
        public static string autosearch_hourly { get { return ResourceManager.GetString("autosearch_hourly", resourceCulture); } }
        public static string autosearch_new { get { return ResourceManager.GetString("autosearch_new", resourceCulture); } }
        public static string autosearch_newfor { get { return ResourceManager.GetString("autosearch_newfor", resourceCulture); } }
        public static string autosearch_weekly { get { return ResourceManager.GetString("autosearch_weekly", resourceCulture); } }
        public static string bibliographicData { get { return ResourceManager.GetString("bibliographicData", resourceCulture); } }
        public static string cancel { get { return ResourceManager.GetString("cancel", resourceCulture); } }
        public static string cannotConnect { get { return ResourceManager.GetString("cannotConnect", resourceCulture); } }
        public static string cantGetMoreLastResultNotAvailable { get { return ResourceManager.GetString("cantGetMoreLastResultNotAvailable", resourceCulture); } }
        public static string changeLog { get { return ResourceManager.GetString("changeLog", resourceCulture); } }
        public static string changePassword { get { return ResourceManager.GetString("changePassword", resourceCulture); } }
        public static string citationSearch { get { return ResourceManager.GetString("citationSearch", resourceCulture); } }
        public static string citationTree { get { return ResourceManager.GetString("citationTree", resourceCulture); } }
        public static string citations { get { return ResourceManager.GetString("citations", resourceCulture); } }
        public static string clear { get { return ResourceManager.GetString("clear", resourceCulture); } }
        public static string clearAll { get { return ResourceManager.GetString("clearAll", resourceCulture); } }
        public static string cleverSearch { get { return ResourceManager.GetString("cleverSearch", resourceCulture); } }
        public static string closeImager { get { return ResourceManager.GetString("closeImager", resourceCulture); } }
        public static string comma { get { return ResourceManager.GetString("comma", resourceCulture); } }
        public static string comment { get { return ResourceManager.GetString("comment", resourceCulture); } }
        public static string commentHistory { get { return ResourceManager.GetString("commentHistory", resourceCulture); } }
        public static string commentStatus { get { return ResourceManager.GetString("commentStatus", resourceCulture); } }
        public static string company { get { return ResourceManager.GetString("company", resourceCulture); } }
        public static string companySpecificData { get { return ResourceManager.GetString("companySpecificData", resourceCulture); } }
        public static string completeResult { get { return ResourceManager.GetString("completeResult", resourceCulture); } }
        public static string confirmPassword { get { return ResourceManager.GetString("confirmPassword", resourceCulture); } }
        public static string confirmPasswordFieldNotEqualToNewPasswordField { get { return ResourceManager.GetString("confirmPasswordFieldNotEqualToNewPasswordField", resourceCulture); } }
        public static string copy { get { return ResourceManager.GetString("copy", resourceCulture); } }
        public static string copyLink { get { return ResourceManager.GetString("copyLink", resourceCulture); } }
        public static string copy_all_items { get { return ResourceManager.GetString("copy_all_items", resourceCulture); } }
        public static string corporateAbst { get { return ResourceManager.GetString("corporateAbst", resourceCulture); } }
        public static string count { get { return ResourceManager.GetString("count", resourceCulture); } }
        public static string countries { get { return ResourceManager.GetString("countries", resourceCulture); } }
        public static string country { get { return ResourceManager.GetString("country", resourceCulture); } }
        public static string create { get { return ResourceManager.GetString("create", resourceCulture); } }
        public static string createCategory { get { return ResourceManager.GetString("createCategory", resourceCulture); } }
        public static string createEvaluation { get { return ResourceManager.GetString("createEvaluation", resourceCulture); } }
        public static string createNewTask { get { return ResourceManager.GetString("createNewTask", resourceCulture); } }
        public static string creationTime { get { return ResourceManager.GetString("creationTime", resourceCulture); } }
        public static string csvFile { get { return ResourceManager.GetString("csvFile", resourceCulture); } }
        public static string dashboard { get { return ResourceManager.GetString("dashboard", resourceCulture); } }
        public static string deassignParentsOnDeleteInfo { get { return ResourceManager.GetString("deassignParentsOnDeleteInfo", resourceCulture); } }
        public static string deassignParentsOnMoveInfo { get { return ResourceManager.GetString("deassignParentsOnMoveInfo", resourceCulture); } }
        public static string deleteResultlist { get { return ResourceManager.GetString("deleteResultlist", resourceCulture); } }
        public static string deletingThisSearchMayCauseErrorsInMonitoringOrModifyOtherSavedSearches { get { return ResourceManager.GetString("deletingThisSearchMayCauseErrorsInMonitoringOrModifyOtherSavedSearches", resourceCulture); } }
        public static string descending { get { return ResourceManager.GetString("descending", resourceCulture); } }
        public static string detailView { get { return ResourceManager.GetString("detailView", resourceCulture); } }
        public static string dialogSearchPatentnumber { get { return ResourceManager.GetString("dialogSearchPatentnumber", resourceCulture); } }
        public static string direction { get { return ResourceManager.GetString("direction", resourceCulture); } }
        public static string displayed { get { return ResourceManager.GetString("displayed", resourceCulture); } }
        public static string displayedResults { get { return ResourceManager.GetString("displayedResults", resourceCulture); } }
        public static string doYouReallyWantToClose { get { return ResourceManager.GetString("doYouReallyWantToClose", resourceCulture); } }
        public static string doYouReallyWantToCopy { get { return ResourceManager.GetString("doYouReallyWantToCopy", resourceCulture); } }
        public static string doYouReallyWantToDeleteThisEvaluationFormular { get { return ResourceManager.GetString("doYouReallyWantToDeleteThisEvaluationFormular", resourceCulture); } }
        public static string doYouWantToRemoveAllSelection { get { return ResourceManager.GetString("doYouWantToRemoveAllSelection", resourceCulture); } }
        public static string documentLinks { get { return ResourceManager.GetString("documentLinks", resourceCulture); } }
        public static string documentNumber { get { return ResourceManager.GetString("documentNumber", resourceCulture); } }
        public static string documentSpecific { get { return ResourceManager.GetString("documentSpecific", resourceCulture); } }
        public static string documents { get { return ResourceManager.GetString("documents", resourceCulture); } }
        public static string dontDisplayThisPageAgain { get { return ResourceManager.GetString("dontDisplayThisPageAgain", resourceCulture); } }
        public static string downloadCompleteActiveResult { get { return ResourceManager.GetString("downloadCompleteActiveResult", resourceCulture); } }
        public static string downloadFailed { get { return ResourceManager.GetString("downloadFailed", resourceCulture); } }
        public static string edit { get { return ResourceManager.GetString("edit", resourceCulture); } }
        public static string editHighlightingScheme { get { return ResourceManager.GetString("editHighlightingScheme", resourceCulture); } }
        public static string english { get { return ResourceManager.GetString("english", resourceCulture); } }
        public static string evaluate { get { return ResourceManager.GetString("evaluate", resourceCulture); } }
        public static string evaluateOptional { get { return ResourceManager.GetString("evaluateOptional", resourceCulture); } }
        public static string excelExport { get { return ResourceManager.GetString("excelExport", resourceCulture); } }
        public static string execute { get { return ResourceManager.GetString("execute", resourceCulture); } }
        public static string export { get { return ResourceManager.GetString("export", resourceCulture); } }
        public static string extended { get { return ResourceManager.GetString("extended", resourceCulture); } }
        public static string famMember { get { return ResourceManager.GetString("famMember", resourceCulture); } }
        public static string families { get { return ResourceManager.GetString("families", resourceCulture); } }
        public static string familyChart { get { return ResourceManager.GetString("familyChart", resourceCulture); } }
        public static string fastAccessToWeldaBexPortable { get { return ResourceManager.GetString("fastAccessToWeldaBexPortable", resourceCulture); } }
        public static string fieldName { get { return ResourceManager.GetString("fieldName", resourceCulture); } }
        public static string file { get { return ResourceManager.GetString("file", resourceCulture); } }
        public static string filed { get { return ResourceManager.GetString("filed", resourceCulture); } }
        public static string filingDate { get { return ResourceManager.GetString("filingDate", resourceCulture); } }
        public static string filter { get { return ResourceManager.GetString("filter", resourceCulture); } }
        public static string filterTheFamilyMembers { get { return ResourceManager.GetString("filterTheFamilyMembers", resourceCulture); } }
        public static string firstClaim { get { return ResourceManager.GetString("firstClaim", resourceCulture); } }
        public static string firstName { get { return ResourceManager.GetString("firstName", resourceCulture); } }
        public static string firstPublication { get { return ResourceManager.GetString("firstPublication", resourceCulture); } }
        public static string firstPublished { get { return ResourceManager.GetString("firstPublished", resourceCulture); } }
        public static string folder { get { return ResourceManager.GetString("folder", resourceCulture); } }
        public static string folderSegments { get { return ResourceManager.GetString("folderSegments", resourceCulture); } }
        public static string folderSelectionAdministration { get { return ResourceManager.GetString("folderSelectionAdministration", resourceCulture); } }
        public static string fullTextDownload { get { return ResourceManager.GetString("fullTextDownload", resourceCulture); } }
        public static string german { get { return ResourceManager.GetString("german", resourceCulture); } }
        public static string granted { get { return ResourceManager.GetString("granted", resourceCulture); } }
        public static string graphicalAnalysis { get { return ResourceManager.GetString("graphicalAnalysis", resourceCulture); } }
        public static string groupedApplicants { get { return ResourceManager.GetString("groupedApplicants", resourceCulture); } }
        public static string groupingAuto { get { return ResourceManager.GetString("groupingAuto", resourceCulture); } }
        public static string groupingManu { get { return ResourceManager.GetString("groupingManu", resourceCulture); } }
        public static string help { get { return ResourceManager.GetString("help", resourceCulture); } }
        public static string highestStatusCommentOfPatentFamily { get { return ResourceManager.GetString("highestStatusCommentOfPatentFamily", resourceCulture); } }
        public static string highlighting { get { return ResourceManager.GetString("highlighting", resourceCulture); } }
        public static string hintExcelExport { get { return ResourceManager.GetString("hintExcelExport", resourceCulture); } }
        public static string hintUseSynonymHighlighting { get { return ResourceManager.GetString("hintUseSynonymHighlighting", resourceCulture); } }
        public static string history { get { return ResourceManager.GetString("history", resourceCulture); } }
        public static string image { get { return ResourceManager.GetString("image", resourceCulture); } }
        public static string imager { get { return ResourceManager.GetString("imager", resourceCulture); } }
        public static string insertOldPasswordFirst { get { return ResourceManager.GetString("insertOldPasswordFirst", resourceCulture); } }
        public static string internalFamID { get { return ResourceManager.GetString("internalFamID", resourceCulture); } }
        public static string inventor { get { return ResourceManager.GetString("inventor", resourceCulture); } }
        public static string language { get { return ResourceManager.GetString("language", resourceCulture); } }
        public static string languageChangedMessage { get { return ResourceManager.GetString("languageChangedMessage", resourceCulture); } }
        public static string lastModified { get { return ResourceManager.GetString("lastModified", resourceCulture); } }
        public static string lastModifiedUser { get { return ResourceManager.GetString("lastModifiedUser", resourceCulture); } }
        public static string lastStatusCommentOfDocument { get { return ResourceManager.GetString("lastStatusCommentOfDocument", resourceCulture); } }
        public static string lastStatusCommentOfPatentFamily { get { return ResourceManager.GetString("lastStatusCommentOfPatentFamily", resourceCulture); } }
        public static string legalStatus { get { return ResourceManager.GetString("legalStatus", resourceCulture); } }
        public static string legalStatusOfPatentFamily { get { return ResourceManager.GetString("legalStatusOfPatentFamily", resourceCulture); } }
        public static string lessThanSixLettersAreNotAllowed { get { return ResourceManager.GetString("lessThanSixLettersAreNotAllowed", resourceCulture); } }
        public static string load { get { return ResourceManager.GetString("load", resourceCulture); } }
        public static string loaded { get { return ResourceManager.GetString("loaded", resourceCulture); } }
        public static string loadingFigures { get { return ResourceManager.GetString("loadingFigures", resourceCulture); } }
        public static string location { get { return ResourceManager.GetString("location", resourceCulture); } }
        public static string logOut { get { return ResourceManager.GetString("logOut", resourceCulture); } }
        public static string manageAutoSearch { get { return ResourceManager.GetString("manageAutoSearch", resourceCulture); } }
        public static string manageOrganisationUnits { get { return ResourceManager.GetString("manageOrganisationUnits", resourceCulture); } }
        public static string manageProcesses { get { return ResourceManager.GetString("manageProcesses", resourceCulture); } }
        public static string manageResultSets { get { return ResourceManager.GetString("manageResultSets", resourceCulture); } }
        public static string manageSearch { get { return ResourceManager.GetString("manageSearch", resourceCulture); } }
        public static string manageWorkflow { get { return ResourceManager.GetString("manageWorkflow", resourceCulture); } }
        public static string markAsNotRelevant { get { return ResourceManager.GetString("markAsNotRelevant", resourceCulture); } }
        public static string markAsRead { get { return ResourceManager.GetString("markAsRead", resourceCulture); } }
        public static string markAsUnread { get { return ResourceManager.GetString("markAsUnread", resourceCulture); } }
        public static string markedPatents { get { return ResourceManager.GetString("markedPatents", resourceCulture); } }
        public static string maxNofDisplayedTiles { get { return ResourceManager.GetString("maxNofDisplayedTiles", resourceCulture); } }
        public static string missingOperator { get { return ResourceManager.GetString("missingOperator", resourceCulture); } }
        public static string myPatentList { get { return ResourceManager.GetString("myPatentList", resourceCulture); } }
        public static string name { get { return ResourceManager.GetString("name", resourceCulture); } }
        public static string nameAlreadyExists { get { return ResourceManager.GetString("nameAlreadyExists", resourceCulture); } }
        public static string nameAlreadyExistsWantToReplace { get { return ResourceManager.GetString("nameAlreadyExistsWantToReplace", resourceCulture); } }
        public static string nameOfAssigningUser { get { return ResourceManager.GetString("nameOfAssigningUser", resourceCulture); } }
        public static string @new { get { return ResourceManager.GetString("new", resourceCulture); } }
        public static string newActionName { get { return ResourceManager.GetString("newActionName", resourceCulture); } }
        public static string newPassword { get { return ResourceManager.GetString("newPassword", resourceCulture); } }
        public static string noDocLink { get { return ResourceManager.GetString("noDocLink", resourceCulture); } }
        public static string noFiguresAvailable { get { return ResourceManager.GetString("noFiguresAvailable", resourceCulture); } }
        public static string noFurtherImages { get { return ResourceManager.GetString("noFurtherImages", resourceCulture); } }
        public static string noPermission { get { return ResourceManager.GetString("noPermission", resourceCulture); } }
        public static string nodeInfoType { get { return ResourceManager.GetString("nodeInfoType", resourceCulture); } }
        public static string none { get { return ResourceManager.GetString("none", resourceCulture); } }
        public static string notEnoughMemoryToDisplayAllPages { get { return ResourceManager.GetString("notEnoughMemoryToDisplayAllPages", resourceCulture); } }
        public static string notRelevant { get { return ResourceManager.GetString("notRelevant", resourceCulture); } }
        public static string notRelevantResults { get { return ResourceManager.GetString("notRelevantResults", resourceCulture); } }
        public static string nothingToDownload { get { return ResourceManager.GetString("nothingToDownload", resourceCulture); } }
        public static string numbersearch { get { return ResourceManager.GetString("numbersearch", resourceCulture); } }
        public static string ok { get { return ResourceManager.GetString("ok", resourceCulture); } }
        public static string oldPassword { get { return ResourceManager.GetString("oldPassword", resourceCulture); } }
        public static string oneFamilyMember { get { return ResourceManager.GetString("oneFamilyMember", resourceCulture); } }
        public static string onlineHelp { get { return ResourceManager.GetString("onlineHelp", resourceCulture); } }
        public static string open { get { return ResourceManager.GetString("open", resourceCulture); } }
        public static string openPatents { get { return ResourceManager.GetString("openPatents", resourceCulture); } }
        public static string openSearch { get { return ResourceManager.GetString("openSearch", resourceCulture); } }
        public static string openSession { get { return ResourceManager.GetString("openSession", resourceCulture); } }
        public static string options { get { return ResourceManager.GetString("options", resourceCulture); } }
        public static string order { get { return ResourceManager.GetString("order", resourceCulture); } }
        public static string organisationUnit { get { return ResourceManager.GetString("organisationUnit", resourceCulture); } }
        public static string other { get { return ResourceManager.GetString("other", resourceCulture); } }
        public static string owner { get { return ResourceManager.GetString("owner", resourceCulture); } }
        public static string page { get { return ResourceManager.GetString("page", resourceCulture); } }
        public static string password { get { return ResourceManager.GetString("password", resourceCulture); } }
        public static string passwordChangeFailed { get { return ResourceManager.GetString("passwordChangeFailed", resourceCulture); } }
        public static string passwordChanged { get { return ResourceManager.GetString("passwordChanged", resourceCulture); } }
        public static string patentContainingFolder { get { return ResourceManager.GetString("patentContainingFolder", resourceCulture); } }
        public static string patentNumber { get { return ResourceManager.GetString("patentNumber", resourceCulture); } }
        public static string patentnumberAndApplicationNumber { get { return ResourceManager.GetString("patentnumberAndApplicationNumber", resourceCulture); } }
        public static string patents { get { return ResourceManager.GetString("patents", resourceCulture); } }
        public static string pdfDownloadLink { get { return ResourceManager.GetString("pdfDownloadLink", resourceCulture); } }
        public static string pdfExport { get { return ResourceManager.GetString("pdfExport", resourceCulture); } }
        public static string permissions { get { return ResourceManager.GetString("permissions", resourceCulture); } }
        public static string pleaseEnterANewName { get { return ResourceManager.GetString("pleaseEnterANewName", resourceCulture); } }
        public static string pleaseEnterName { get { return ResourceManager.GetString("pleaseEnterName", resourceCulture); } }
        public static string pleaseSelectAPatent { get { return ResourceManager.GetString("pleaseSelectAPatent", resourceCulture); } }
        public static string pleaseSelectOneOrMoreApplicantGroups { get { return ResourceManager.GetString("pleaseSelectOneOrMoreApplicantGroups", resourceCulture); } }
        public static string pleaseSelectSeperatorAndPatentsToDownload { get { return ResourceManager.GetString("pleaseSelectSeperatorAndPatentsToDownload", resourceCulture); } }
        public static string priority { get { return ResourceManager.GetString("priority", resourceCulture); } }
        public static string priorityCountries { get { return ResourceManager.GetString("priorityCountries", resourceCulture); } }
        public static string priorityDate { get { return ResourceManager.GetString("priorityDate", resourceCulture); } }
        public static string process { get { return ResourceManager.GetString("process", resourceCulture); } }
        public static string project_confirmDelete { get { return ResourceManager.GetString("project_confirmDelete", resourceCulture); } }
        public static string publicationOfTheApplication { get { return ResourceManager.GetString("publicationOfTheApplication", resourceCulture); } }
        public static string publicationOfTheGrant { get { return ResourceManager.GetString("publicationOfTheGrant", resourceCulture); } }
        public static string publicationOfUtilityModel { get { return ResourceManager.GetString("publicationOfUtilityModel", resourceCulture); } }
        public static string publish { get { return ResourceManager.GetString("publish", resourceCulture); } }
        public static string publishResearch { get { return ResourceManager.GetString("publishResearch", resourceCulture); } }
        public static string published { get { return ResourceManager.GetString("published", resourceCulture); } }
        public static string publishedDate { get { return ResourceManager.GetString("publishedDate", resourceCulture); } }
        public static string rank { get { return ResourceManager.GetString("rank", resourceCulture); } }
        public static string read { get { return ResourceManager.GetString("read", resourceCulture); } }
        public static string readResults { get { return ResourceManager.GetString("readResults", resourceCulture); } }
        public static string remove { get { return ResourceManager.GetString("remove", resourceCulture); } }
        public static string rename { get { return ResourceManager.GetString("rename", resourceCulture); } }
        public static string replace { get { return ResourceManager.GetString("replace", resourceCulture); } }
        public static string reset { get { return ResourceManager.GetString("reset", resourceCulture); } }
        public static string result { get { return ResourceManager.GetString("result", resourceCulture); } }
        public static string resultCannotBeReplacedByItself { get { return ResourceManager.GetString("resultCannotBeReplacedByItself", resourceCulture); } }
        public static string save { get { return ResourceManager.GetString("save", resourceCulture); } }
        public static string saveChanges { get { return ResourceManager.GetString("saveChanges", resourceCulture); } }
        public static string saveSearch { get { return ResourceManager.GetString("saveSearch", resourceCulture); } }
        public static string saveSession { get { return ResourceManager.GetString("saveSession", resourceCulture); } }
        public static string score { get { return ResourceManager.GetString("score", resourceCulture); } }
        public static string search { get { return ResourceManager.GetString("search", resourceCulture); } }
        public static string searchInOwnStock { get { return ResourceManager.GetString("searchInOwnStock", resourceCulture); } }
        public static string searchInSearch4ipDatabase { get { return ResourceManager.GetString("searchInSearch4ipDatabase", resourceCulture); } }
        public static string searchIsUsedForMonitoringOrInOtherSearches { get { return ResourceManager.GetString("searchIsUsedForMonitoringOrInOtherSearches", resourceCulture); } }
        public static string searchPatent { get { return ResourceManager.GetString("searchPatent", resourceCulture); } }
        public static string searchPhrase { get { return ResourceManager.GetString("searchPhrase", resourceCulture); } }
        public static string searchServiceValidUntil { get { return ResourceManager.GetString("searchServiceValidUntil", resourceCulture); } }
        public static string searchingForFigures { get { return ResourceManager.GetString("searchingForFigures", resourceCulture); } }
        public static string seconds { get { return ResourceManager.GetString("seconds", resourceCulture); } }
        public static string selectAll { get { return ResourceManager.GetString("selectAll", resourceCulture); } }
        public static string selectFamilyMembers { get { return ResourceManager.GetString("selectFamilyMembers", resourceCulture); } }
        public static string selectGroupsFromManualApplicantGrouping { get { return ResourceManager.GetString("selectGroupsFromManualApplicantGrouping", resourceCulture); } }
        public static string selectSIPStandardApplicants { get { return ResourceManager.GetString("selectSIPStandardApplicants", resourceCulture); } }
        public static string selectSegmentBeforeStartingAnalysis { get { return ResourceManager.GetString("selectSegmentBeforeStartingAnalysis", resourceCulture); } }
        public static string selectUser { get { return ResourceManager.GetString("selectUser", resourceCulture); } }
        public static string selectWhatYouWantToDo { get { return ResourceManager.GetString("selectWhatYouWantToDo", resourceCulture); } }
        public static string selected { get { return ResourceManager.GetString("selected", resourceCulture); } }
        public static string selectedPatents { get { return ResourceManager.GetString("selectedPatents", resourceCulture); } }
        public static string selectedResults { get { return ResourceManager.GetString("selectedResults", resourceCulture); } }
        public static string selection { get { return ResourceManager.GetString("selection", resourceCulture); } }
        public static string selectionAssistant { get { return ResourceManager.GetString("selectionAssistant", resourceCulture); } }
        public static string semicolon { get { return ResourceManager.GetString("semicolon", resourceCulture); } }
        public static string setToTop { get { return ResourceManager.GetString("setToTop", resourceCulture); } }
        public static string shortComment { get { return ResourceManager.GetString("shortComment", resourceCulture); } }
        public static string shortStatus { get { return ResourceManager.GetString("shortStatus", resourceCulture); } }
        public static string showAll { get { return ResourceManager.GetString("showAll", resourceCulture); } }
        public static string showSelected { get { return ResourceManager.GetString("showSelected", resourceCulture); } }
        public static string simple { get { return ResourceManager.GetString("simple", resourceCulture); } }
        public static string simplifiedLegalStatus { get { return ResourceManager.GetString("simplifiedLegalStatus", resourceCulture); } }
        public static string sippatents { get { return ResourceManager.GetString("sippatents", resourceCulture); } }
        public static string sortResultSet { get { return ResourceManager.GetString("sortResultSet", resourceCulture); } }
        public static string status { get { return ResourceManager.GetString("status", resourceCulture); } }
        public static string status_any { get { return ResourceManager.GetString("status_any", resourceCulture); } }
        public static string succesfullProxyConnect { get { return ResourceManager.GetString("succesfullProxyConnect", resourceCulture); } }
        public static string task { get { return ResourceManager.GetString("task", resourceCulture); } }
        public static string task_confirmdelete { get { return ResourceManager.GetString("task_confirmdelete", resourceCulture); } }
        public static string taskfoldereventItem_confirmdelete { get { return ResourceManager.GetString("taskfoldereventItem_confirmdelete", resourceCulture); } }
        public static string template { get { return ResourceManager.GetString("template", resourceCulture); } }
        public static string theComparisonBroughtNoResult { get { return ResourceManager.GetString("theComparisonBroughtNoResult", resourceCulture); } }
        public static string thisSiteCanBeOpenedInTheMenuBar { get { return ResourceManager.GetString("thisSiteCanBeOpenedInTheMenuBar", resourceCulture); } }
        public static string time { get { return ResourceManager.GetString("time", resourceCulture); } }
        public static string title { get { return ResourceManager.GetString("title", resourceCulture); } }
        public static string tools { get { return ResourceManager.GetString("tools", resourceCulture); } }
        public static string topApplicantsAutoGrouping { get { return ResourceManager.GetString("topApplicantsAutoGrouping", resourceCulture); } }
        public static string topApplicantsManGrouping { get { return ResourceManager.GetString("topApplicantsManGrouping", resourceCulture); } }
        public static string topCpc { get { return ResourceManager.GetString("topCpc", resourceCulture); } }
        public static string topIpc { get { return ResourceManager.GetString("topIpc", resourceCulture); } }
        public static string unknownUser { get { return ResourceManager.GetString("unknownUser", resourceCulture); } }
        public static string unread { get { return ResourceManager.GetString("unread", resourceCulture); } }
        public static string unreadReadNotRelevant { get { return ResourceManager.GetString("unreadReadNotRelevant", resourceCulture); } }
        public static string unreadResults { get { return ResourceManager.GetString("unreadResults", resourceCulture); } }
        public static string unselectAll { get { return ResourceManager.GetString("unselectAll", resourceCulture); } }
        public static string username { get { return ResourceManager.GetString("username", resourceCulture); } }
        public static string view { get { return ResourceManager.GetString("view", resourceCulture); } }
        public static string word { get { return ResourceManager.GetString("word", resourceCulture); } }
        public static string wordExport { get { return ResourceManager.GetString("wordExport", resourceCulture); } }
        public static string wordStatistic { get { return ResourceManager.GetString("wordStatistic", resourceCulture); } }
        public static string write { get { return ResourceManager.GetString("write", resourceCulture); } }
        public static string yourSessionWasTerminated { get { return ResourceManager.GetString("yourSessionWasTerminated", resourceCulture); } }
        public static string patentFamily { get { return ResourceManager.GetString("patentFamily", resourceCulture); } }
    }
}
