/*
 * Holds compile-time constants: block markers and DLL file names for the page format, default
 * names, two Amazon SQS queue URLs and, under ProprietiesNames, property keys grouped by object
 * type. Nothing here executes. Every member is const, so its value is copied into each calling
 * assembly at compile time, and a change only takes effect after those callers are rebuilt.
 * Several keys share one literal across object types; for example, "imgFile" appears in both LMBOX
 * and LMImage, so a key string alone does not tell which type it belongs to.
 */
using System;

namespace BelreRio
{
    /// <summary>
    /// The class is static, so it cannot be instantiated, and members are reached as Constants.X or
    /// through nested paths such as Constants.ProprietiesNames.LMPanel.X.
    /// </summary>
    public static class Constants
    {
        // Text constants

        // Constantes utilisées pour la création de variable temporaire pour les Objets ou les Pages
        public const string STR_DELIMITER = "-------------------------------------------------------------------------";

        public const string STR_PAG_HEADER = "DALSATIX-HYPERMEDIA PAGE";
        /// <summary>
        /// The value includes the colon and both spaces, so its length is 10, and any prefix match
        /// or Substring(STR_VERSION.Length) must account for all of them.
        /// </summary>
        public const string STR_VERSION = "version : ";

        /// <summary>
        /// Each block marker ends with a space and an opening brace; "OBJET {" is 7 characters, so
        /// text holding only "OBJET" would not equal it. The palette marker's text is MASKCOLOR
        /// even though the constant is named PALETTE.
        /// </summary>
        public const string STR_PALETTE = "MASKCOLOR {";
        public const string STR_OBJET = "OBJET {";
        public const string STR_PAGE = "PAGE {";
        public const string STR_OBJWEB = "OBJWEB {";
        public const string STR_TEXTE = "TEXTE {";

        /// <summary>
        /// These page and web-object DLL names are kept apart from the default object DLLs listed
        /// under Paths.
        /// </summary>
        public const string STR_DLL_PAGE = "LMPAGE.DLL";
        public const string STR_DLL_OBWEB = "LMOWEB.DLL";

        // Paths
        // Default DLL objects file
        public const string STR_DLL_IMG = "LMIMG.DLL";
        public const string STR_DLL_TXT = "LMTXT.DLL";
        public const string STR_DLL_PANEL = "LMPANEL.DLL";
        /// <summary>
        /// These two names use mixed case, unlike the all-capital names above, which matters
        /// wherever file names are compared case-sensitively.
        /// </summary>
        public const string STR_DLL_SIMPLEMENU = "LMSimpleMenu.DLL";
        public const string STR_DLL_SIMPLEBUTTON = "LMSimpleButton.DLL";

        // File Names
        public const string STR_PALETTE_FILE_NAME = "Palette.LMPAL";

        /// <summary>
        /// The values carry a WCX_ prefix that the constant names lack, so when tracing where a key
        /// is used, search for the value rather than the name.
        /// </summary>
        public const string STR_LWC_DEFAULT_PAG = "WCX_STR_DEFAULT_PAG";
        public const string STR_LWC_DEFAULT_VERSION = "WCX_STR_DEFAULT_VERSION";
        public const string STR_DEFAULT_OBJECTS_CONTAINER_PROJECT = "DEFAULT_OBJECTS_CONTAINER_PROJECT";

        public const string STR_EMPTY_PROJECT_EMPTY_PAGE_NAME = "tc";

        public const int PAG_MAX_CHARS_BY_LINE = 2000;

        // SQS WORKER ENVIRONMENT VARIABLES
        public const String LM_OBJECTS_FACTORY_JOBS_TODO_Q_NAME = "https://sqs.us-east-1.amazonaws.com/123456789012/LMObjectsFactoryJobsToDoQ";
        /// <summary>
        /// Despite the Q_NAME suffix, this holds a full Amazon SQS queue URL, not a bare queue
        /// name; the jobs-to-do and jobs-done queues differ only in their final path segment.
        /// </summary>
        public const String LM_OBJECTS_FACTORY_JOBS_DONE_Q_NAME = "https://sqs.us-east-1.amazonaws.com/123456789012/LMObjectsFactoryJobsDoneQ";

        // Object specific paramaters names

        // Accordion History Text
        public static class ProprietiesNames
        {
            /// <summary>
            /// These are six keys: two colors for each of the passive, active and hover states. In
            /// each value, the final letter p, a or h marks the state, and the digit 1 or 2 marks
            /// primary or secondary.
            /// </summary>
            public static class LMAccordion
            {
                public const string PRIMARY_BACKGROUND_COLOR_PASSIVE = "BackgroundColor1p";
                public const string SECONDARY_BACKGROUND_COLOR_PASSIVE = "BackgroundColor2p";
                public const string PRIMARY_BACKGROUND_COLOR_ACTIVE = "BackgroundColor1a";
                public const string SECONDARY_BACKGROUND_COLOR_ACTIVE = "BackgroundColor2a";
                public const string PRIMARY_BACKGROUND_COLOR_HOVER = "BackgroundColor1h";
                public const string SECONDARY_BACKGROUND_COLOR_HOVER = "BackgroundColor2h";
            }

            public static class LMBOX
            {
                public const string IMAGE_FILE = "imgFile";
            }

            public static class LMCanvas
            {
                /// <summary>
                /// These three literals are the same as LMPanel's PRIMARY_BACKGROUND_COLOR,
                /// SECONDARY_BACKGROUND_COLOR and DIV_BACKGROUND_IMAGE, so canvas and panel use
                /// identical key names for these settings.
                /// </summary>
                public const string PRIMARY_BACKGROUND_COLOR = "BackgroundColor1";
                public const string SECONDARY_BACKGROUND_COLOR = "BackgroundColor2";
                public const string IMAGE_FILE = "DivBgImg";
            }

            // Cloud Element History Text
            public static class LMCloudElement
            {
                public const string CLOUD_ELEMENT_ID = "CloudElementId";
            }

            // Diaporama Object Text
            public static class LMDiaporama
            {
                public const string NAVIGATION_TYPE = "navigationType";
            }

            // Google Map History Text
            public static class LMGoogleMap
            {
                // Parameter mods
                public const string PATH_SOURCE = "pathSrc";
                /// <summary>
                /// The values use the spelling "adresse1" and "adresse2" although the constant
                /// names are English; lookups must use these exact literals.
                /// </summary>
                public const string FIRST_ADDRESS = "adresse1";
                public const string SECOND_ADDRESS = "adresse2";
                public const string STREET_VIEW = "streetView";
                public const string CONTROLS_ENABLED = "controlsEnabled";
            }

            // Image Text
            public static class LMImage
            {
                public const string IMAGE_FILE = "imgFile";
                public const string MASKS = "masks";
                public const string MASK_FILE = "mskFile";
                /// <summary>
                /// This literal is the short lower-case "color", unlike the capitalized, numbered
                /// color keys of other object types.
                /// </summary>
                public const string MASK_COLOR = "color";
            }

            // Web Object History Text
            public static class LMObjWeb
            {
                /// <summary>
                /// This is the same literal, "TextText", as LMSimpleButton.TEXT_TEXT.
                /// </summary>
                public const string TEXT_TEXT = "TextText";
                public const string REQUIRE_COOKIES = "RequireCookies";
            }

            // Base Object history text
            public static class LMObjects
            {
                // General Object settings
                public const string HORIZONTAL_POSITION = "X";
                /// <summary>
                /// These are single-letter keys: X and Y hold the position, W and H the size, and
                /// the exact upper-case letters are the key names.
                /// </summary>
                public const string VERTICAL_POSITION = "Y";
                public const string HORIZONTAL_LENGTH = "W";
                public const string VERTICAL_LENGTH = "H";

                /// <summary>
                /// "URL" and "OpenNewPage" are also the literals of LMSimpleMenu.ELEMENT_URL and
                /// ELEMENT_OPEN_NEW.
                /// </summary>
                public const string URL_PATH = "URL";
                public const string URL_OPEN_NEW = "OpenNewPage";
            }

            // Panel history text
            public static class LMPanel
            {
                //Au besoin, si pour une raison ou une autre nous devions faire évoluer le panel
                //pour ajouter des propriétés complexes ou des propriétés similaires mais dont la
                //définition varie à l'usage, voici les noms déjà réservés pour les propriétés de
                //ce type:
                //
                //¤Couleur d'arrière-plan simple
                //DivBackgroundColor -
                //
                //¤Couleur d'arrière-plan en dégradé
                //BackgroundColor1 = Couleur de départ du container.
                //BackgroundColor2 = Couleur de fin du container.
                //GradientStyle = Style du dégradé.
                //              0 = Horizontal
                //              1 = Vertical
                //              2 = Diagonal
                //
                //¤Image d'arrière-plan

                public const string PRIMARY_BACKGROUND_COLOR = "BackgroundColor1";
                public const string SECONDARY_BACKGROUND_COLOR = "BackgroundColor2";
                public const string GRADIENT_STYLE = "GradientStyle";
                public const string DIV_BACKGROUND_IMAGE = "DivBgImg"; //Correspond au fichier source de l'image
                public const string DISPLAYMODE = "CurrentDisplayMode"; //Mode courant du panel: 0 = Affichage par défaut, 1 = Image en plein écran, 2 = Menu visible
            }

            // Photo Gallery Object Text
            public static class LMPhotoGallery
            {
                public const string PHOTO_GALLERY_ALBUM_ID = "PhotoGalleryAlbumId";
                public const string PHOTO_GALLERY_ID = "PhotoGalleryId";
            }

            // Simple Button History Text
            public static class LMSimpleButton
            {
                // Primary Colors

                public const string PRIMARY_COLOR = "Color1";
                /// <summary>
                /// The primary keys end in the digit 1, and no key ending in 2 is declared in this
                /// class.
                /// </summary>
                public const string PRIMARY_BORDER_COLOR = "BorderColor1";
                public const string PRIMARY_ICON_COLOR = "IconColor1";

                // Text
                public const string TEXT_TEXT = "TextText";
                public const string TEXT_SIZE = "TextSize";
                public const string TEXT_COLOR = "TextColor";
                public const string TEXT_POSITION = "TextPosition";

                // Icon
                public const string ICON_TYPE = "IconType";
                public const string ICON_IMAGE = "IconImage";
                /// <summary>
                /// The literal is "IconCharacter" although the constant name says FA_CHARACTER;
                /// lookups go by the literal.
                /// </summary>
                public const string ICON_FA_CHARACTER = "IconCharacter";
                public const string ICON_SIZE = "IconSize";
            }

            // Simple Form History Text
            public static class LMSimpleForm
            {
                /// <summary>
                /// "PrimaryColor" is also the literal of LMSimpleMenu.PRIMARY_MAIN_COLOR, and
                /// "BackgroundColor" here has no digit, unlike LMPanel's "BackgroundColor1".
                /// </summary>
                public const string PRIMARY_SUBMIT_COLOR = "PrimaryColor";
                public const string PRIMARY_BACKGROUND_COLOR = "BackgroundColor";
            }

            // Menu History Text
            public static class LMSimpleMenu
            {
                /// <summary>
                /// The ten color keys form primary and secondary pairs for the main, border,
                /// gradient, hover and hover-gradient colors.
                /// </summary>
                public const string PRIMARY_MAIN_COLOR = "PrimaryColor";
                public const string SECONDARY_MAIN_COLOR = "SecondaryColor";
                public const string PRIMARY_BORDER_COLOR = "PrimaryBorderColor";
                public const string SECONDARY_BORDER_COLOR = "SecondaryBorderColor";
                public const string PRIMARY_GRADIENT_COLOR = "PrimaryGradientColor";
                public const string SECONDARY_GRADIENT_COLOR = "SecondaryGradientColor";
                public const string PRIMARY_HOVER_COLOR = "PrimaryHoverColor";
                public const string SECONDARY_HOVER_COLOR = "SecondaryHoverColor";
                public const string PRIMARY_HOVER_GRADIENT_COLOR = "PrimaryHoverGradientColor";
                public const string SECONDARY_HOVER_GRADIENT_COLOR = "SecondaryHoverGradientColor";
                public const string NUMBER_ELEMENTS = "NumElements";
                public const string ELEMENT = "Element";

                public const string ELEMENT_NAME = "Name";
                public const string ELEMENT_URL = "URL";
                public const string ELEMENT_OPEN_NEW = "OpenNewPage";

                public const string ORIENTATION = "Orientation";
                public const string PRIMARY_SPACING = "PrimarySpacing";

                public const string MENUINSTANCE = "MenuInstanceName";
            }

            // Tab control History Text
            public static class LMTabCtl
            {
                /// <summary>
                /// These are three primary and secondary pairs, for body, header and hover, each
                /// numbered with a trailing 1 or 2.
                /// </summary>
                public const string PRIMARY_BODY_COLOR = "BodyColor1";
                public const string SECONDARY_BODY_COLOR = "BodyColor2";
                public const string PRIMARY_HEADER_COLOR = "HeaderColor1";
                public const string SECONDARY_HEADER_COLOR = "HeaderColor2";
                public const string PRIMARY_HOVER_COLOR = "HoverColor1";
                public const string SECONDARY_HOVER_COLOR = "HoverColor2";
            }

            // Youtube History Text
            public static class LMYoutube
            {
                // Parameter mods
                public const string VIDEO_SOURCE = "vidSrc";
                public const string START_TIME = "startTime";
                public const string END_TIME = "endTime";
                public const string AUTOPLAY = "autoplay";
            }
        }
    }
}
