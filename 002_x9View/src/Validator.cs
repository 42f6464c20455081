/*
 * Decides whether a field's text is Valid, Warning or Error, and holds a catalogue of ready-made
 * static Validator instances for that. Each instance combines an optional regular expression that
 * the value must match, an optional second expression that turns a failed match into a warning
 * rather than an error, and an optional analyzer delegate. The constructors compile the
 * expressions once through SetupRegexp, and Check runs the test on each call. The static helpers
 * (dates, times, nine-digit checksum and numeric ranges) fit the AnalyzeDelegate shape, so several
 * catalogue entries pass them in to check meaning after the pattern has checked shape.
 */
using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace x9View
{
    /// <summary>
    /// This class is responsible for determining if field data matches some expected
    /// pattern (RegEx).  If there is no match, this class can return the error state
    /// of that field.
    /// </summary>
    public class Validator
    {
        /// <summary>
        /// Set once in each constructor and only read back through OverrideType; every static
        /// instance in this class passes true.
        /// </summary>
        bool overrideType;
        /// <summary>
        /// Optional deeper check. Check calls it only when regexpFail is null or matches, so a
        /// shape failure never reaches the delegate.
        /// </summary>
        AnalyzeDelegate fnAnalyze;
		/// <summary>
		/// Despite the name, a match here means the value passes the first stage. A null reference
		/// skips the stage, and the value goes straight to fnAnalyze or is Valid.
		/// </summary>
		System.Text.RegularExpressions.Regex regexpFail;
		/// <summary>
		/// Consulted only when regexpFail exists and did not match. A match here downgrades the
		/// outcome from Error to Warning.
		/// </summary>
		System.Text.RegularExpressions.Regex regexpWarn;
        /// <summary>
        /// Human-readable description of the accepted values, as given by each static instance (for
        /// example "Y or N").
        /// </summary>
        string message;

        /// <summary>
        /// Compiles a pattern into the field passed by ref. A null pattern leaves the field as it
        /// was, which is how the two-pattern constructor ends up with a null regexpWarn when no
        /// warning pattern is given.
        /// </summary>
        void SetupRegexp(ref System.Text.RegularExpressions.Regex r, string pattern, bool rtol)
        {
            if (pattern != null)
            {
                // Compiled trades slower construction for faster repeated matching, which suits
                // the long-lived static instances below.
                RegexOptions o = RegexOptions.Compiled | RegexOptions.Singleline;
                // Callers pass true for right-justified or numeric fields such as
                // IsValid_ZeroFilled_RJ, so the engine scans from the end of the text.
                if (rtol)
                    o |= RegexOptions.RightToLeft;
                r = new System.Text.RegularExpressions.Regex(pattern, o);
            }
        }

        /// <summary>
        /// Returns the state for one value. For IsValid_Version_937 "03" matches the first pattern
        /// and is Valid, "13" misses it but matches the warning pattern and is Warning, and "05"
        /// matches neither and is Error. The fd argument is not read here; only sVal is examined.
        /// </summary>
        public eObjectState Check(FieldData fd, string sVal)
        {
            eObjectState e = eObjectState.Valid;
            // Order matters: the pass pattern is tested first, and only its success lets the
            // analyzer run. With no pass pattern, the analyzer alone decides, or the result is
            // Valid when there is no analyzer.
            if (regexpFail == null || regexpFail.IsMatch(sVal))
                e = fnAnalyze != null ? fnAnalyze(sVal) : eObjectState.Valid;
            else if (regexpWarn != null && regexpWarn.IsMatch(sVal))
                e = eObjectState.Warning;
            else
                e = eObjectState.Error;

            return e;
        }

        /// <summary>
        /// Single-pattern form used by most catalogue entries: a match gives Valid, anything else
        /// gives Error, because regexpWarn stays null and there is no analyzer.
        /// </summary>
        public Validator(string patternFail, bool rtolFail, bool _overrideType, string _message)
        {
            regexpWarn = null;
            overrideType = _overrideType;
            fnAnalyze = null;
            message = _message;
            SetupRegexp(ref regexpFail, patternFail, rtolFail);
        }

        /// <summary>
        /// Two-pattern form. A value matching neither pattern is an Error, and one matching only
        /// patternWarn is a Warning. patternWarn may be null, in which case the constructor behaves
        /// like the single-pattern one.
        /// </summary>
        public Validator(string patternFail, bool rtolFail, string patternWarn, bool rtolWarn, bool _overrideType, string _message)
        {
            message = _message;
            overrideType = _overrideType;
            fnAnalyze = null;
            SetupRegexp(ref regexpFail, patternFail, rtolFail);
            SetupRegexp(ref regexpWarn, patternWarn, rtolWarn);
        }

        /// <summary>
        /// The pattern gates the delegate. In IsValid_TTTTAAAAC, "^\d{9}$" must match before the
        /// checksum runs, so "12345678" (eight digits) is an Error without any checksum work.
        /// </summary>
        public Validator(AnalyzeDelegate _fnAnalyze, string patternFail, bool rtolFail, bool _overrideType, string _message)
        {
            regexpWarn = null;
            overrideType = _overrideType;
            fnAnalyze = _fnAnalyze;
            message = _message;
            SetupRegexp(ref regexpFail, patternFail, rtolFail);
        }

        /// <summary>
        /// Analyzer-only form: both expressions are null, so Check returns whatever the delegate
        /// returns for every input.
        /// </summary>
        public Validator(AnalyzeDelegate _fnAnalyze, bool _overrideType, string _message)
        {
            regexpFail = null;
            regexpWarn = null;
            overrideType = _overrideType;
            fnAnalyze = _fnAnalyze;
            message = _message;
        }

        /// <summary>
        /// Exposes the flag given at construction. This class does not act on it itself.
        /// </summary>
        public bool OverrideType
        {
            get { return overrideType; }
        }

        /// <summary>
        /// Passing a null format provider makes TryParseExact use the current culture. Exactly
        /// eight digits in year-month-day order are required, and impossible days such as the 29th
        /// of February in a non-leap year fail to parse and give Error.
        /// </summary>
        static eObjectState ValidateDate(string s)
        {
            bool ok = false;
            DateTime dt;
            if (DateTime.TryParseExact(s, "yyyyMMdd", null, DateTimeStyles.AssumeLocal, out dt))
                ok = true;

            if (!ok)
                return eObjectState.Error;
            return eObjectState.Valid;
        }

        /// <summary>
        /// Parses like ValidateDate, then accepts only dates from 21 days before now to 5 days
        /// after.
        /// </summary>
        static eObjectState ValidateDate_UCD_Endpoint(string s)
        {
            bool ok = false;
            DateTime dt;
            if (DateTime.TryParseExact(s, "yyyyMMdd", null, DateTimeStyles.AssumeLocal, out dt))
            {
                // The parsed date is midnight local time, while Now includes the time of day.
                // TimeSpan.Days truncates toward zero, so today's date yields a small negative
                // span and Days is 0, and a date 1.5 days back gives -1.
                TimeSpan span = dt.Subtract(DateTime.Now);
                if (-21 <= span.Days && span.Days <= 5)
                    ok = true;
            }

            if (!ok)
                return eObjectState.Error;
            return eObjectState.Valid;
        }

        /// <summary>
        /// Generic form of the endpoint check. If both limits are 0 or negative, no range test is
        /// made and any parsable date from 1993 onward is Valid. With daysBefore 21 and daysAfter
        /// 5, a date 6 whole days ahead gives span.Days 6 &gt; 5 and is Error.
        /// </summary>
        public static eObjectState IsValidDate(string s, int daysBefore, int daysAfter)
        {
            eObjectState result = eObjectState.Error;
            DateTime dt;
            if (DateTime.TryParseExact(s, "yyyyMMdd", null, DateTimeStyles.AssumeLocal, out dt))
            {
                bool inRange = true;
                if (daysBefore > 0 || daysAfter > 0)
                {
                    TimeSpan span = dt.Subtract(DateTime.Now);
                    // Each bound is tested only on its own side of zero, so a negative daysAfter
                    // alone cannot reject past dates.
                    if ((span.Days > 0 && span.Days > daysAfter) || (span.Days < 0 && span.Days < -daysBefore))
                        inRange = false;
                }

                // The year floor applies even when no day range is given, so any date before 1993
                // is always an Error.
                if (inRange && dt.Year >= 1993)
                    result = eObjectState.Valid;
            }

            return result;
        }

        /// <summary>
        /// A value made only of asterisks is accepted as Valid without a date check. Anything else,
        /// including the empty string, which does not match "^\*+$", goes through ValidateDate.
        /// </summary>
        static eObjectState ValidateDate_FRB(string s)
        {
            eObjectState result = eObjectState.Valid;
            // The expression is built on every call, so the Compiled option adds compile cost each
            // time rather than paying it once.
            System.Text.RegularExpressions.Regex r = new System.Text.RegularExpressions.Regex("^\\*+$", RegexOptions.Compiled);
            if (!r.IsMatch(s))
                result = ValidateDate(s);

            return result;
        }

        /// <summary>
        /// "HHmmss" uses the 24-hour clock, so "235959" is Valid and "240000" or a five-character
        /// value is Error.
        /// </summary>
        static eObjectState ValidateTimeWithSeconds(string s)
        {
            DateTime dt;
            if (!DateTime.TryParseExact(s, "HHmmss", null, DateTimeStyles.AssumeLocal, out dt))
                return eObjectState.Error;
            return eObjectState.Valid;
        }

        /// <summary>
        /// Same check with "HHmm": "0930" is Valid; "930" and "2400" are Error.
        /// </summary>
        static eObjectState ValidateTime(string s)
        {
            DateTime dt;
            if (!DateTime.TryParseExact(s, "HHmm", null, DateTimeStyles.AssumeLocal, out dt))
                return eObjectState.Error;
            return eObjectState.Valid;
        }

        /// <summary>
        /// Accepts a nine-character value outright if index 4 or 5 is a hyphen or the first
        /// character is a blank. Those shapes come from the TTTTT-FFF, TTTT-AAAA and bTTTTAAAA
        /// alternatives in the routing-number patterns. Otherwise the value must pass a 3-7-1
        /// weighted sum that is a multiple of 10.
        /// </summary>
        static eObjectState Validate_TTTTAAAAC(string s)
        {
            eObjectState result = eObjectState.Error;
            // For "123456780": (1*3+2*7+3) + (4*3+5*7+6) + (7*3+8*7+0) = 20 + 53 + 77 = 150. 150 %
            // 10 is 0, so the value is Valid. Any length other than 9 is Error before indexing, so
            // the indexer cannot go out of range.
            if (s.Length == 9 && (s[5] == '-' || s[4] == '-' || s[0] == ' ' ||
                ((s[0] - '0') * 3 + (s[1] - '0') * 7 + (s[2] - '0') +
                 (s[3] - '0') * 3 + (s[4] - '0') * 7 + (s[5] - '0') +
                 (s[6] - '0') * 3 + (s[7] - '0') * 7 + (s[8] - '0')) % 10 == 0))
                result = eObjectState.Valid;

            return result;
        }

        /// <summary>
        /// Strict variant: the hyphen and blank shortcuts are rejected instead of accepted, so only
        /// a plain nine-character value whose 3-7-1 weighted sum is a multiple of 10 is Valid.
        /// Letters are not rejected separately; each character's offset from '0' enters the sum.
        /// </summary>
        public static eObjectState IsModChecked(string s)
        {
            eObjectState result = eObjectState.Error;
            if (s.Length == 9 && s[5] != '-' && s[4] != '-' && s[0] != ' ' &&
                ((s[0] - '0') * 3 + (s[1] - '0') * 7 + (s[2] - '0') +
                 (s[3] - '0') * 3 + (s[4] - '0') * 7 + (s[5] - '0') +
                 (s[6] - '0') * 3 + (s[7] - '0') * 7 + (s[8] - '0')) % 10 == 0)
                result = eObjectState.Valid;

            return result;
        }

        /// <summary>
        /// Checks the first eight characters as a number. The accepted bands are 1 to 9999, 1000000
        /// to 12999999, 21000000 to 32709999 and 80000000 to 80009999. Zero, non-numeric text and
        /// values between the bands are Error.
        /// </summary>
        public static eObjectState IsRouteNumberInUCDRange(string s)
        {
            eObjectState result = eObjectState.Valid;
            // Substring throws ArgumentOutOfRangeException when s is shorter than eight
            // characters, so callers must pass at least that many.
            s = s.Substring(0, 8);
            int n;
            // Example: "01234567" parses to 1234567, which lies in the second band, so the result
            // is Valid; "15000000" falls between the second and third bands and is Error.
            if (!int.TryParse(s, out n) || n == 0 ||
                (n > 9999 && n < 1000000) ||
                (n > 12999999 && n < 21000000) ||
                (n > 32709999 && n < 80000000) ||
                n > 80009999)
                result = eObjectState.Error;

            return result;
        }

        #region Many Validators

		/// <summary>
		/// Catalogue entries built once at type initialisation and shared by every caller. Most use
		/// the single-pattern constructor with false for right-to-left and true for the flag, so a
		/// non-match is an Error.
		/// </summary>
		public static Validator IsValid_YN							= new Validator("^[YyNn]$",       false, true, "Y or N");
		public static Validator IsValid_YNU							= new Validator("^[YyNnUu]$",     false, true, "Y, N or U");
		public static Validator IsValid_Y							= new Validator("^[Yy]$",         false, true, "Y");
		public static Validator IsValid_N							= new Validator("^[Nn]$",         false, true, "N");
		/// <summary>
		/// Requires at least one space and nothing else; an empty string does not match "^ +$" and
		/// is an Error.
		/// </summary>
		public static Validator IsValid_Blank						= new Validator("^ +$",           false, true, "blank");
		/// <summary>
		/// Left-justified zero fill: one or more zeros followed by optional trailing spaces, so
		/// "000  " passes and "  000" fails.
		/// </summary>
		public static Validator IsValid_ZeroFilled_LJ				= new Validator("^0+ *$",         false, true, "zero filled");
		/// <summary>
		/// Right-justified variant: only zeros, scanned right to left, so any blank makes it an
		/// Error.
		/// </summary>
		public static Validator IsValid_ZeroFilled_RJ				= new Validator("^0+$",           true,  true, "zero filled");
		/// <summary>
		/// Analyzer-only entries from here to the time validators: no pattern gate, so the
		/// delegate's result is the final state.
		/// </summary>
		public static Validator IsValid_Date						= new Validator(ValidateDate      ,true,  "yyyyMMdd for any date after January 1, 1993");
		public static Validator IsValid_Date_UCD_Endpoint			= new Validator(ValidateDate_UCD_Endpoint, true, "yyyyMMdd for any date after January 1, 1993");
		public static Validator IsValid_Date_FRB					= new Validator(ValidateDate_FRB, true,  "yyyyMMdd for any date after January 1, 1993");
		public static Validator IsValid_TimeWithSeconds				= new Validator(ValidateTimeWithSeconds, true,  "hhmmss, where hh is hours from 0 - 23, mm minutes and dd seconds both 0 - 59");
		public static Validator IsValid_Time						= new Validator(ValidateTime      , true,  "hhmm, where hh is hours from 0 - 23 and mm minutes from 0 - 59");
		public static Validator IsValid_0to2						= new Validator("^[0-2]$",        false, true, "0 - 2");
		/// <summary>
		/// Two stages: the value must be exactly nine digits and then pass the weighted checksum in
		/// Validate_TTTTAAAAC.
		/// </summary>
		public static Validator IsValid_TTTTAAAAC					= new Validator(Validate_TTTTAAAAC, "^\\d{9}$", false, true, "TTTTAAAAC (see specification)");
		public static Validator IsValid_TTTTT_FFF					= new Validator("^\\d{5}-\\d{3}$", false, true, "TTTTT-FFF (see specification)");
		/// <summary>
		/// Hyphenated values that reach Validate_TTTTAAAAC are accepted there without a checksum,
		/// so only the nine-digit form is checksum-tested.
		/// </summary>
		public static Validator IsValid_TTTTAAAAC_or_TTTTT_FFF		= new Validator(Validate_TTTTAAAAC, "^(\\d{9})|(\\d{5}-\\d{3})$",  true, true, "TTTTAAAAC or TTTTT-FFF (see specification)");
		/// <summary>
		/// Also admits TTTT-AAAA and a leading-blank form. Validate_TTTTAAAAC then accepts those by
		/// the hyphen-at-index-4 and blank-first-character shortcuts.
		/// </summary>
		public static Validator IsValid_RoutingNumber_US			= new Validator(Validate_TTTTAAAAC, "^(\\d{9})|(\\d{5}-\\d{3})|(\\d{4}-\\d{4})|( \\d{8})$", false, true, "TTTTAAAAC, TTTTT-FFF, TTTT-AAAA, or bTTTTAAAA (see specification)"); 
		public static Validator IsValid_00000SXXX					= new Validator("^00000((100[1-46])|(101[06])|1039|1219|1815|([1-3]177)|([0972]869))$", false, true, "00000SXXX (see specification)");
		public static Validator IsValid_000RRSDDD					= new Validator("^000[01-379]0((100[1-46])|(101[06])|1039|1219|1815|([1-3]177)|([0972]869))$",false, true, "000RRSDD (see specification)");
		public static Validator IsValid_RoutingNumber_Wachovia		= new Validator("^\\d{4}-\\d{4}$", false, true, "NNNN-NNNN, where N is any digit between 0 and 9");
		public static Validator IsValid_ReturnReason_937			= new Validator("^[A-Xa-x]$",     false, true, "A - X");
		public static Validator IsValid_ReturnReason_180			= new Validator("^([A-Za-z1-9] )|(0[1-9])|(9[A-Za-z0-9])|(1[0-69])|(2[0-8])|(3[1-6])|(4[1-3])|50|(7[0-24-9])|80$", false, true, "A - Z, 1 - 9, 2 - 16, 19 - 28, 31 - 36, 41 - 43, 50, 70 - 72, 74 - 80, or 9x where x is 0 - 9 or A - Z");
		public static Validator IsValid_ReturnReason_CDN			= new Validator("^([1-9] )|(0[1-9])|([1-5][0-9])|(6[0-7])|(7[01])$", false, true, "1 - 67, 70 or 71");
		public static Validator IsValid_AdditionalReturnReason_CDN	= new Validator("^([1-9] )|(0[1-9])|([1-6][0-9])|(7[01])$",          false, true, "1 - 71");
		public static Validator IsValid_ReturnReason_UCD1			= new Validator("^[A-Sa-sWwXxZz3]$", false, true, "A-S, W, X, Z or 3");
		public static Validator IsValid_ReturnReason_UCD2			= new Validator("^[IiQqUuVvYy123]$", false, true, "I, Q, U-V, Y, or 1-3");
		public static Validator IsValid_ReturnReason_UCD3			= new Validator("^[AaC-Zc-z12]$", false, true, "A, C-Z, 1 or 2");
		public static Validator IsValid_ReturnReason_UCD4			= new Validator("^[A-Za-z12]$", false, true, "A-Z, 1 or 2");
		public static Validator IsValid_EndorsementReturnReason_CDN	= new Validator("^01|17|33|34|51$", false, true, "1, 17, 33, 34 or 51");
		/// <summary>
		/// Requires exactly three trailing spaces after any run of digits, including none, so three
		/// spaces alone match.
		/// </summary>
		public static Validator IsValid_ItemSequenceNumber_CDN		= new Validator("^[0-9]*   $",     false, true, "0 - 9");
		public static Validator IsValid_ItemSequenceNumber_UCD		= new Validator("^[0-9]+ *$",      false, true, "numeric, non blank");
		/// <summary>
		/// Asterisks stand in for a questionable sequence number, matching the all-asterisk
		/// shortcut in ValidateDate_FRB.
		/// </summary>
		public static Validator IsValid_ItemSequenceNumber_FRB		= new Validator("^(([0-9]+)|(\\*+)) *$", false, true, "numeric, non blank with '*' for questionable data");
		/// <summary>
		/// "03" is Valid and "13" is a Warning, not an Error; anything else is an Error.
		/// </summary>
		public static Validator IsValid_Version_937					= new Validator("^03$", false, "^13$", false, true, "03 or 13");
		public static Validator IsValid_Version_Wachovia			= new Validator("^03$",            false, true, "03");
		public static Validator IsValid_Version_180					= new Validator("^20$",            false, true, "20");
        public static Validator IsValid_Version_UCD                 = new Validator("^03$",            false, true, "03");
		public static Validator IsValid_DestinationName_Wachovia	= new Validator("^WACHOVIA BANK *$", false, true, "\"WACHOVIA BANK\" (left justified)");
        /// <summary>
        /// Right-to-left scan; requires one or more digits and exactly one trailing space.
        /// </summary>
        public static Validator IsValid_CreditOnUs_Wachovia = new Validator("^\\d+ $", true, true, "13 numeric digits (left justified)");
		public static Validator IsValid_RecordType_US				= new Validator("^[NnEeIiFf]$",    false, true, "N, E, I or F");
		public static Validator IsValid_RecordType_Wachovia			= new Validator("^[Ii]$",          false, true, "I");
		public static Validator IsValid_RecordType_CDN				= new Validator("^[EeIi]$",          false, true, "E or I");
		public static Validator IsValid_RecordType_UCD              = new Validator("^[EeFfIi]$",      false, true, "E, F, or I");
		public static Validator IsValid_DocumentationType_US1		= new Validator("^[A-Ma-mZz]$",    false, true, "A - M or Z");
		public static Validator IsValid_DocumentationType_US2		= new Validator("^[A-Ma-m]$",      false, true, "A - M");
		public static Validator IsValid_DocumentationType_Wachovia	= new Validator("^[Gg]$",          false, true, "G");
		public static Validator IsValid_DocumentationType_CDN		= new Validator("^[CcGg]$",          false, true, "C or G");
        public static Validator IsValid_DocumentationType_UCD1      = new Validator("^[CcGgKkLlZz]$", false, true, "C, G, K, L or Z");
        public static Validator IsValid_DocumentationType_UCD2      = new Validator("^[CcGgKkLl]$", false, true, "C, G, K, or L");
        public static Validator IsValid_DocumentationType_UCD3      = new Validator("^[GgKk]$", false, true, "G or K");
        public static Validator IsValid_DocumentationType_UCD4      = new Validator("^[Gg]$", false, true, "G");
		public static Validator IsValid_ExternalProcessingCode_UCD	= new Validator("^[01346-9\\*]$",  false, true, "0 - 1, 3 - 4, 6 - 9 or *");
		public static Validator IsValid_ExternalProcessingCode_FRB	= new Validator("^[01468-9]$",     false, true, "0 - 1, 4, 6, or 8 - 9");
		public static Validator IsValid_FedWorkType_937				= new Validator("^[0-9A-Ea-e]$", false, "^[HhIi]$", false, true, "0 - 9, A - E, H or I");
		public static Validator IsValid_FedWorkType_180				= new Validator("^(0[1-9])|([1-9] )|([12][0-9])|(3[0-6])|(6[1-6])|(9[1-4])$", false, true, "1 - 36, 61 - 66 or 91 - 94");
		public static Validator IsValid_FedWorkType_CDN				= new Validator("^9[12]$",         false, true, "91 or 92");
		public static Validator IsValid_FedWorkType_FRB				= new Validator("^[A-Ca-cHhIi1-378]$", false, true, "A, B, C, H, I, 1, 2, 3, 7 or 8");
		public static Validator IsValid_CollectionType_937			= new Validator("^(0[13])|(8[01])$", false, true, "1, 3, 80 or 81");
		public static Validator IsValid_CollectionType_180			= new Validator("^(0[0135679])|(1[02])|20|(8[0-5])|99$", false, true, "0, 1, 3, 5 - 7, 9, 10, 12, 20, 80 - 85 or 99");
		public static Validator IsValid_CollectionType_CDN			= new Validator("^(0[1356])|(8[01])$", false, true, "1, 3, 5, 6, 80 or 81");
		public static Validator IsValid_CollectionType_Wachovia     = new Validator("^01$", false, true, "1");
		public static Validator IsValid_CollectionType_UCD1         = new Validator("^0[13]$", false, true, "1 or 3");
		public static Validator IsValid_CollectionType_UCD2         = new Validator("^0[1-3]$", false, true, "1, 2 or 3");
		public static Validator IsValid_CollectionType_UCD3         = new Validator("^0[1-35]$", false, true, "1, 2, 3 or 5");
		public static Validator IsValid_ReturnsIndicator_UCD		= new Validator("^[EeRr ]$", false, true, "E, R, or blank");
		public static Validator IsValid_ReturnsIndicator2_UCD		= new Validator("^[EeRrDdXx ]$", false, true, "E, R, D, X, or blank");
		public static Validator IsValid_ReturnAcceptance            = new Validator("^[0-9A-Fa-f]$", false, true, "0 - 9 or A - F");
		public static Validator IsValid_ImageTestOverride_180       = new Validator("^[0A-Ra-r]$", false, true, "0 or A - R");
		public static Validator IsValid_ImageViewCompressionAlgorithm_CDN	= new Validator("^(0[0 ])|21$", false, true, "0 or 21");
		public static Validator IsValid_RecordUsage_937				= new Validator("^[1-9Aa]$", false, true, "1 - 9 or A");
		public static Validator IsValid_RecordUsage_180				= new Validator("^[1-9]$", false, true, "1 - 9");
        public static Validator IsValid_AccountCode                 = new Validator("^[1-5A-Ja-j]$", false, true, "1 - 5 or A - J");
		public static Validator IsValid_OwnerIdentifierIndicator	= new Validator("^[0-5]$", false, true, "0 - 5");
		public static Validator IsValid_OwnerIdentifierIndicator_4	= new Validator("^4$", false, true, "4");
		/// <summary>
		/// Optional leading zeros before a final 1, so "0001" and "1" both pass. The same pattern
		/// style is used for the LengthOfUserData entries below.
		/// </summary>
		public static Validator IsValid_OwnerIdentifier				= new Validator("^0*1$", true, true, "1");
		public static Validator IsValid_OwnerIdentifierModifier		= new Validator("^100-180 *$", false, true, "100-180");
		public static Validator IsValid_FormatTypeVersionLevel      = new Validator("^001$", false, true, "001");
		public static Validator IsValid_LengthOfUserData_80         = new Validator("^0*80$", true, true, "80");
		public static Validator IsValid_LengthOfUserData_110        = new Validator("^0*110$", true, true, "110");
		public static Validator IsValid_LengthOfUserData_130        = new Validator("^0*130$", true, true, "130");
		public static Validator IsValid_LengthOfUserData_290        = new Validator("^0*290$", true, true, "290");
		/// <summary>
		/// The character class "[0-59]" means 0 through 5 or 9, matching the message.
		/// </summary>
		public static Validator IsValid_EndorsementIndicator        = new Validator("^[0-59]$", true, true, "0 - 5 or 9");
		public static Validator IsValid_RecordFormat_001            = new Validator("^001$", false, true, "001");
		public static Validator IsValid_RecordFormat_002            = new Validator("^002$", false, true, "002");
		public static Validator IsValid_CountryCode_US              = new Validator("^[Uu][Ss]$", false, true, "US");
		/// <summary>
		/// Right-to-left scan of a slash-separated layout: an optional digits, hyphen, asterisk or
		/// blank part, then a slash and up to four digits.
		/// </summary>
		public static Validator IsValid_OnUs_CDN                    = new Validator("^ *(([0-9-* ]*[0-9-*])|( ))/\\d{0,4}$", true, true, "(see specification)");
		public static Validator IsValid_ArchiveType_US				= new Validator("^[A-Ia-i]$", false, true, "A - I");
		public static Validator IsValid_ConversionIndicator_US		= new Validator("^[0-8]$", false, true, "0 - 8");
		public static Validator IsValid_CorrectionIndicator_US		= new Validator("^[0-4]$", false, true, "0 - 4");
		public static Validator IsValid_MagneticReadIndicator_US	= new Validator("^[0-3]$", false, true, "0 - 3");
		public static Validator IsValid_MICRValidIndicator			= new Validator("^[1-4]$", false, true, "1 - 4");
		public static Validator IsValid_CheckDetailAddendumCount	= new Validator("^0[01]$", false, true, "0 or 1");
		public static Validator IsValid_VariableSizeRecordIndicator	= new Validator("^[01]$", false, true, "0 or 1");
		public static Validator IsValid_RePresentmentIndicator		= new Validator("^[1-6]$", false, true, "1 - 6");
		public static Validator IsValid_EndorsingBankIdentifier		= new Validator("^[0-3]$", false, true, "0 - 3");
		public static Validator IsValid_ReturnNotificationIndicator	= new Validator("^[1-2]$", false, true, "1 - 2");
		public static Validator IsValid_MisdirectedReturn			= new Validator("^[1-2]$", false, true, "1 - 2");
		public static Validator IsValid_NumberOfTimesReturned		= new Validator("^[0-3]$", false, true, "0 - 3");
		public static Validator IsValid_NonHitIndicator				= new Validator("^[OoIi]$", false, true, "O or I");
		public static Validator IsValid_TestFileIndicator			= new Validator("^[PpTt]$", false, true, "P or T");
		public static Validator IsValid_TestFileIndicator_180       = new Validator("^[PpTtAaBb]$", false, true, "P, T, A or B");
		public static Validator IsValid_ImageIndicator				= new Validator("^[0-3]$", false, true, "0 - 3");
		public static Validator IsValid_ImageIndicator_UCD1         = new Validator("^[01]$", false, true, "0 - 1");
		public static Validator IsValid_ImageIndicator_UCD2         = new Validator("^[1]$", false, true, "1");
		public static Validator IsValid_ImageIndicator_Wachovia		= new Validator("^1$", false, true, "1");
		public static Validator IsValid_ImageIndicator_CDN			= new Validator("^1$", false, true, "1");
		public static Validator IsValid_ViewSideIndicator			= new Validator("^[01]$", false, true, "0 or 1");
		public static Validator IsValid_ViewDescriptor_Wachovia		= new Validator("^00$", false, true, "0");
		public static Validator IsValid_ViewDescriptor_CDN			= new Validator("^00$", false, true, "0");
		public static Validator IsValid_ViewDescriptor_UCD			= new Validator("^00$", false, true, "0");
		public static Validator IsValid_DigitalCertificateIndicator	= new Validator("^[01]$", false, true, "0 or 1");
		public static Validator IsValid_DigitalCertificateIndicator_CDN = new Validator("^0$", false, true, "0");
		public static Validator IsValid_DigitalSignatureIndicator	= new Validator("^[01]$", false, true, "0 or 1");
		public static Validator IsValid_DigitalSignatureIndicator_Wachovia = new Validator("^0$", false, true, "0");
		public static Validator IsValid_DigitalSignatureIndicator_CDN	= new Validator("^0$", false, true, "0");
		public static Validator IsValid_ImageTIFFVarianceIndicator	= new Validator("^[ 0-9A-Fa-f]$", false, true, "0 - 9, A - F, or blank");
		public static Validator IsValid_OverrideIndicator			= new Validator("^[ 0A-Ra-r]$", false, true, "0, A - R, or blank");
		public static Validator IsValid_ImageRecreateIndicator		= new Validator("^[01]$", false, true, "0 or 1");
		public static Validator IsValid_ImageViewFormatIndicator_Wachovia = new Validator("^0+$", false, true, "0");
		public static Validator IsValid_ImageViewFormatIndicator_CDN = new Validator("^0+$", false, true, "0");
		public static Validator IsValid_ImageViewFormatIndicator_UCD = new Validator("^00|01|2[0-4]$", false, true, "00, 01, or 20-24");
		public static Validator IsValid_ImageViewCompressionAlgorithmIdentifier_Wachovia = new Validator("^0+$", false, true, "0");
		public static Validator IsValid_ImageViewCompressionAlgorithmIdentifier_CDN = new Validator("^0+$", false, true, "0");
		public static Validator IsValid_ImageViewCompressionAlgorithmIdentifier_UCD = new Validator("^0[0-2]|2[1-3]$", false, true, "00-02, or 21-23");
		public static Validator IsValid_ImageViewType				= new Validator("^[0-4]$", false, true, "0 - 4");
        public static Validator IsValid_ImageViewType_CDN           = new Validator("^[01]$", false, true, "0 or 1");
        public static Validator IsValid_ImageTestOverrideIndicator  = new Validator("^[0A-Ra-r]$", false, true, "0 or A - R");
        /// <summary>
        /// A single blank is a Warning rather than an Error; the same holds for the Wachovia and
        /// CDN clipping-origin entries below.
        /// </summary>
        public static Validator IsValid_ClippingOrigin              = new Validator("^[0-4]$", false, "^ $", false, true, "0 - 4");
		public static Validator IsValid_ClippingOrigin_Wachovia		= new Validator("^0$", false, "^ $", false, true, "0");
		public static Validator IsValid_ClippingOrigin_CDN			= new Validator("^0$", false, "^ $", false, true, "0");
		public static Validator IsValid_TestingOrgIDIndicator		= new Validator("^[0-4]$", false, true, "0 - 4");
		public static Validator IsValid_GlobalImageTestFlag			= new Validator("^[0-2]$", false, true, "0 - 2");
		public static Validator IsValid_ImageTestFlag				= new Validator("^[0-3]$", false, true, "0 - 3");
		public static Validator IsValid_ImageTestSupplierIDIndicator = new Validator("^[0-4]$", false, true, "0 - 4");
		public static Validator IsValid_ImageTestMethod				= new Validator("^[0-2]$", false, true, "0 - 2");
		public static Validator IsValid_DebitCreditIndicator		= new Validator("^2$", false, true, "2");
		public static Validator IsValid_ProcessControl_WellsFargo	= new Validator("^  6586$", false, true, "6586");
		public static Validator IsValid_RoutingNumber_WellsFargo	= new Validator("^500000377$", false, true, "500000377");
		public static Validator IsValid_WorkCode_WellsFargo			= new Validator("^3$", false, true, "3");
		/// <summary>
		/// Empty message; only uppercase letters, digits or a blank are accepted, so a lowercase
		/// letter is an Error.
		/// </summary>
		public static Validator IsValid_FileIDModifier				= new Validator("^[A-Z0-9 ]$", false, true, "");
		/// <summary>
		/// Three letters or digits followed by at least one space; a value without trailing spaces
		/// is an Error.
		/// </summary>
		public static Validator IsValid_Viewpointe					= new Validator("^[A-Za-z0-9][A-Za-z0-9][A-Za-z0-9] +$", false, true, "");

        #endregion
    }
}
