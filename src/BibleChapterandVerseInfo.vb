' Keeps the Bible book tables the rest of the program shares: the names of the 66 books in several
' languages and spellings, short forms, chapter counts, two-digit book codes, and the current
' book, chapter and verse held as text. BibleBookInfo must run before any of the 1-based tables is
' read. It fills those tables, then copies one of them into NameBook according to the language
' read from the registry. The three selectbooknumber functions go the other way, turning a full
' Persian name, a short Persian name or an English name into a book number, with 0 when nothing
' matches. Each function's case labels repeat the text of the table it mirrors, so a spelling
' changed in one place must be changed in the other.
Imports System.Windows
Module BibleChapterandVerseInfo
    Public ProgrammCounter As Boolean
    ''' <summary>
    ''' Current book, held as text. Main uses it directly as an index into NameBook_Fa, which
    ''' converts it implicitly. It must therefore hold a whole number from 1 to 66 by then: text
    ''' that is not a number throws there, and 0 reaches slot 0, which is never filled.
    ''' </summary>
    Public Booknumber As String
    ''' <summary>
    ''' Current chapter as text. Main shows it unchanged in the fast-access chapter box and passes
    ''' it to LoadMarkup together with Booknumber.
    ''' </summary>
    Public Bookchapter As String
    ''' <summary>
    ''' Current verse as text; Main copies it unchanged into the fast-access verse box.
    ''' </summary>
    Public Versenumber As String
    ''' <summary>
    ''' An upper bound of 66 gives 67 slots, so book n sits at index n with no offset, and slot 0
    ''' exists but is never filled. selectbooknumber_FA is the reverse of this table, label for
    ''' label.
    ''' </summary>
    Public NameBook_Fa(66) As String ' 66 is number of books in bible
    ''' <summary>
    ''' Short Persian forms, stored at the same indices as the full names; selectbooknumber_FA_short
    ''' is the reverse. Entries 8, 17 and 37 hold the same text as in NameBook_Fa, so both lookups
    ''' give the same number for those three.
    ''' </summary>
    Public NameBook_Fa_Short(66) As String ' 66 is number of books in bible
    ''' <summary>
    ''' English names, with book n at index n. readerverse2 takes a verse's book name from here when
    ''' the language is "1" and from NameBook_Fa otherwise; selectbooknumber is the reverse lookup.
    ''' </summary>
    Public NameBook_EN(66) As String ' 66 is number of books in bible
    ''' <summary>
    ''' English short forms. No function here maps them back to a number, so passing one to
    ''' selectbooknumber, for example "1Sam" instead of "1 Samuel", returns 0.
    ''' </summary>
    Public NameBook_EN_Short(66) As String ' 66 is number of books in bible
    ''' <summary>
    ''' Two-digit codes "01" to "66". Every code has the same width, so sorting them as text keeps
    ''' numeric order: "02" comes before "10", whereas plain "2" would sort after "10".
    ''' </summary>
    Public NoBook(66) As String
    ''' <summary>
    ''' Chapter count per book, indexed by book number. The values are assigned from integer
    ''' literals but stored as text, so "150" for book 19 must be converted back before doing
    ''' arithmetic or range checks. A valid chapter for book n runs from 1 to ChapterCount(n).
    ''' </summary>
    Public ChapterCount(66) As String ' inside every book how many chapter 
    Public dbpass As String = "YOUR_DB_PASSWORD"
    ''' <summary>
    ''' Unlike the tables filled in BibleBookInfo, this list is initialised where it is declared and
    ''' starts at index 0, so the first book is element 0 and book n is element n - 1. It holds 67
    ''' entries, the last one coming after the 66 books, so UBound is 66.
    ''' </summary>
    Public NameBook_Ar As String() = {"التكوين", "الخروج", "اللاويين", "العدد", "التثنية", "یشوع", "القضاة", "راعوث", "صموئيل الاول", "صموئيل الثاني", "الملوک الاول", "الملوک الثانی", "اخبار الايام الاول", "اخبار الايام الثانی", "عزرا", "نحميا", "استر", "ايوب", "مزامير", "امثال", "جامعه", "نشيد الاناشيد", "اشعياء", "ارميا", "مراثی ارميا", "حزقيال", "دانيال", "هوشع", "ويل", "عاموس", "عوبديا", "يونان", "ميخا", "ناحوم", "حَبَقّوق", "صفنيا", "حجی", "زکريا", "ملاکی", "الانجيل بحسب متى", "الانجيل بحسب مرقس", "الانجيل بحسب لوقا", "الانجيل بحسب یوحنا", "اعمال الرسل", "رومیان", "کورنتيان الاولی", "کورنتيان الثانيه", "غلاطيان", "افسسيان", "فيلبيان", "کولسیان", "تسالونیکيان الاولی", "تسالونیکيان الثانيه", "تيموثاوس الاولی", "تيموثاوس الثانيه", "تيطس", "فلیمون", "العبرانيين", "يعقوب", "بطرس الاولی", "بطرس الثانيه", "یوحنای الاولی", "یوحنای الثانيه", "یوحنای الثالثه", "یهوذا", "رؤيا", "الاخری"}
    ''' <summary>
    ''' Same layout as NameBook_Ar: zero-based, with the first book at index 0 and one extra entry
    ''' after the 66 books.
    ''' </summary>
    Public NameBook_Tr As String() = {"Tekvin", "Çıkış", "Levililer", "Sayılar", "Yasa", "Yeşu", "Hâkimler", "Rut", "1. Samuel", "2. Samuel", "1. Krallar", "2. Krallar", "1. Tarihler", "2. Tarihler", "Ezra", "Nehemya", "Ester", "Eyüp", "Mezmurlar", "Süleyman'ın Özdeyişleri", "Vaiz", "Özdeyişler", "Yeşaya", "Yeremya", "Ağıtlar", "Hezekiel", "Daniel", "Hoşea", "Yoel", "Amos", "Obadya", "Yunus", "Mika", "Nahum", "Habakkuk", "Sefanya", "Haggay", "Zekeriya", "Malaki", "Matta", "Markos", "Luka", "Yuhanna", "Havarilerin İşleri", "Romalılar", "1. Korintliler", "2. Korintliler", "Galatyalılar", "Efesliler", "Filipililer", "Koloseliler", "1. Selanikliler", "2. Selanikliler", "1. Timoteos", "2. Timoteos", "Titus", "Filimon", "İbraniler", "Yakup", "1. Petrus", "2. Petrus", "1. Yuhanna", "2. Yuhanna", "3. Yuhanna", "Yahuda", "Vahiy", "Diğer"}
    ''' <summary>
    ''' Zero-based abbreviations, with book n at index n - 1. Some of them repeat: "Ez" sits at 14
    ''' and 25, "Nm" at 3 and 33, "So" at 21 and 35, and "Jn" at 31 and 42. An abbreviation alone
    ''' therefore cannot identify a single book in this list.
    ''' </summary>
    Public NameBook_EnF As String() = {"Gen", "Ex", "Lv", "Nm", "Dt", "Jos", "Ju", "Rt", "1S", "2S", "1R", "2R", "1Ch", "2Ch", "Ez", "Ne", "Est", "Job", "Ps", "Pr", "Ec", "So", "Is", "Jr", "Lm", "Ez", "Dn", "Os", "Jl", "Am", "Ab", "Jn", "Mi", "Nm", "Ha", "So", "Hg", "Zch", "Ml", "Mt", "Mc", "Lc", "Jn", "Ac", "Rm", "1Co", "2Co", "Gal", "Eph", "Ph", "Col", "1Th", "2Th", "1Tm", "2Tm", "Ti", "Phm", "Hb", "Js", "1Pr", "2Pr", "1Jn", "2Jn", "3Jn", "Jud", "Rv", "other"}
    ''' <summary>
    ''' Zero-based like NameBook_EnF, with the first book at index 0 and one extra entry at the end.
    ''' </summary>
    Public NameBook_ArF As String() = {"تك", "خر", "لا", "عد", "تث", "يش", "قض", "را", "1صم", "2صم", "1مل", "2مل", "1اخ", "2اخ", "عز", "نح", "است", "اي", "مز", "ام", "جا", "نش", "اش", "ار", "مر", "حز", "دا", "هو", "يو", "عا", "عب", "يون", "مي", "نا", "حب", "صف", "حج", "زك", "ملا", "مت", "مر", "لو", "يو", "اع", "رومية", "1کو", "2کو", "غل", "اف", "في", "کولوسيان", "1تس", "2تس", "1تي", "2تي", "تي", "فل", "عبرانيين", "يعقوب", "1پط", "2پط", "1يو", "2يو", "3يو", "يهو", "رؤ", "other"}
    ''' <summary>
    ''' Zero-based like the other literal lists, with the first book at index 0 and one extra entry
    ''' after the 66 books.
    ''' </summary>
    Public NameBook_FaF As String() = {"پيدايش", "خروج", "لاويان", "اعداد", "تثنيه", "يوشع", "داوران", "راعوت", "1سم", "2سم", "1پاد", "2پاد", "1تا", "2تا", "عزرا", "نحميا", "استر", "ايوب", "مزامیر", "امثال", "جامعه", "غزل", "اشعياء", "ارميا", "مراثي", "حزقيال", "دانيال", "هوشغ", "يوئيل", "عاموس", "عوبديا", "يونس", "ميخا", "ناحوم", "حبقوق", "صفنيا", "حجی", "زکريا", "ملاکی", "متی", "مرقس", "لوقا", "يوحنا", "اعمال", "رومیان", "1قر", "2قر", "غلاطيان", "افسسيان", "فيليپيان", "کولسيان", "1تسا", "2تسا", "1تی", "2تی", "تيطس", "فليمون", "عبرانيان", "يعقوب", "1پطر", "2پطر", "1يو", "2يو", "3يو", "يهودا", "مکا", "other"}
    ''' <summary>
    ''' Zero-based like the others. The entry just before the last starts with a space, so an exact
    ''' text comparison against it must include that space, or both sides must be trimmed first.
    ''' </summary>
    Public NameBook_TrF As String() = {"Var", "Çık", "Lev", "Say", "Yas", "Yeş", "Hak", "Rut", "1Sa", "2Sa", "1Kr", "2Kr", "1Tar", "2Tar", "Ezr", "Ne", "Est", "Eyb", "Mez", "Süleyman’ın", "Va", "Özd", "Yş", "Yr", "Ağıtlar", "Hez", "Dan", "Hşe", "Yow", "Amos", "Ob", "Yun", "Mi", "Nah", "Hab", "Sef", "Hg", "Za", "Mal", "Matta", "Markos", "Luka", "Yuhanna", "Elçilerin", "Rm", "1Kor", "2Kor", "Galatyalılar", "Efeslilere", "Filipililer", "Koloselilere", "1Sel", "2Sel", "1Tim", "2Tim", "Titus", "Filimon", "İbranilere", "Yakup", "1Pe", "2Pe", "1Yu", "2Yu", "3Yu", "Yahuda", " Vahiy", "Diğer"}
    ''' <summary>
    ''' Zero-based, with the first book at index 0 and the extra entry last, in the same order as
    ''' the other literal lists.
    ''' </summary>
    Public NameBook_BL As String() = {"Genesis", "Еxodus", "Leviticus", "Numbers", "Deuteronomy", "Josefy", "Judges", "Ruth", "First Samuel", "The second Samuel", "First  Kings", "The second Kings", "The first  Kronikl", "Second Kronikl", "Ezra", "Nehemiah", "Ester", "Job", "Psallom", "Proverbs", "Freddy", "Song of songs", "Isaiah", "Jeremiah", "Lamentations of  Jeremiah", "Ezekiel", "Daniel", "Hosey", "Joel", "Amos", "Obadiah", "Jonas", "Micah", "Nahum", "Habakkuk", "Zephaniah", "Haggai", "Zechariah", "Malachi", "Gospel Matthewu", "Gospel Mark", "Gospel Luke", "Gospel Jon", "The New Testament", " To Romans", "To the the first Corinthians", "The second Corinthians", "To Galatians", "To Efesians", "To Flipyan", "To Kolosyan", "The first to Tesalonikiya", "The second to Tesalonikiya", "The first to Timoteo", "The second to Timoteo", "To Titus", "Philemona", "To Hebrew", "Jacob", "First Saint Petros", "The second Saint Petros", "The first adventure", "The second adventure", "The third adventure", "Juda", "The Revelation", "Other"}
    ''' <summary>
    ''' Entries come in pairs, two per book in book order, so book n's pair sits at indices 2(n - 1)
    ''' and 2(n - 1) + 1. For example, book 1 uses 0 and 1 and book 2 uses 2 and 3. The two texts in
    ''' a pair are sometimes equal and sometimes differ, so code reading one position of a pair gets
    ''' a different spelling from code reading the other.
    ''' </summary>
    Public NameBook_RA As String() = {"التكوین", "التکویں", "خروج", "خروج", "اللاویین", "اللاویین", "العدد", "العدد", "التثنیة", "التثنیة", "یوشع", "یوشع", "القضاة", "القضاة", "راعوث", "راعوث", "صموئیل الأول", "صموئیل الأول", "صموئیل الثانی", "صموئیل الثانی", "الملوک الأول", "الملوک الأول", "الملوک الثانی", "الملوک الثانی", "اخبار الایام الأول", "اخبار الایام الأول", "اخبار الأیام الثانی", "اخبار الأیام الثانی", "عزرا", "عزرا", "نحمیا", "نحمیا", "استر", "استر", "أیوب", "أیوب", "المزامیر", "المزامیر", "الأمثال", "الأمثال", "الجامعة", "الجامعة", "نشید الأنشاد", "نشید الأنشاد", "اشعیاء", "اشعیاء", "ارمیا", "ارمیا", "مراثی ارمیا", "مراثی ارمیا", "حزقیال", "حزقیال", "دانیال", "دانیال", "هوشع", "هوشع", "یوئیل", "یوئیل", "عاموس", "عاموس", "عبدیا", "عبدیا", "یونان", "یونان", "میخا", "میخا", "ناحوم", "ناحوم", "حبقوق", "حبقوق", "صفنیا", "صفنیا", "حجی", "حجی", "زکریا", "زکریا", "ملاکی", "ملاکی", "متى", "متى", "مرقس", "مرقس", "لوقا", "لوقا", "یوحنا", "یوحنا", "أعمال الرسل", "أعمال الرسل", "رومیين", "رومیين", "کو١", "کورنتيان الاولی", "کو٢", "کورنتيان الثانيه", "غلاطیین", "غلاطیین", "افسسیین", "افسسیین", "فيلبیین", "فيلبیين", "کولوسیان", "کولوسیان", "١تس", "تسالونیکيان الاولی", "٢تس", "تسالونیکيان الثانيه", "١تی", "تيموتاوس الاولی", "٢تی", "تيموتاوس الثانيه", "تی", "تی", "فليمون", "فليمون", "العبرانیين", "العبرانیين", "یعقوب", "یعقوب", "١ بط", "بطرس الاولی", "٢ بط", "بطرس الثانيه", "یو ١", "یوحنای الاولی", "یو ٢", "یوحنای الثانيه", "یو ٣", "یوحنای الثالثه", "یهوذا", "یهوذا", "رؤيا", "رؤيا", "الاخری", "الاخری"}
    ''' <summary>
    ''' Zero-based German names. A few carry a trailing space, such as the twenty-first and
    ''' forty-fifth entries, so exact matching against this list must allow for it.
    ''' </summary>
    Public NameBook_De As String() = {"1. Mose", "2. Mose", "3. Mose", "4. Mose", "5. Mose", "Josua", "Richter", "Rut", "1. Samuel", "2. Samuel", "1. Könige", "2. Könige", "1. Chronik", "2. Chronik", "Esra", "Nehemia", "Ester", "Hiob", "Psalm", "Sprüche", "Prediger ", "Hoheslied", "Jesaja", "Jeremia", "Klagelieder", "Hesekiel", "Daniel", "Hosea", "Joël", "Amos", "Obadja", "Jona", "Micha", "Nahum", "Habakuk", "Zefanja", "Haggai", "Sacharja", "Maleachi", "Matthäusevangelium", "Markusevangelium", "Lukasevangelium", "Johannesevangelium", "Die Apostelgeschichte", "Brief an die Römer ", "1. Brief an die Korinther", "2. Brief an die Korinther", "Brief an die Galater", "Brief an die Epheser", "Brief an die Philipper", "Brief an die Kolosser", "1. Brief an die Tessalonicher", "2. Brief an die Tessalonicher", "1. Brief an Timotheus", "2. Brief an Timotheus", "Brief an Titus", "Brief an Philemon", "Brief an die Hebräerbrief", "Brief des Jakobus", "1. Brief des Petrus", "2. Brief des Petrus", "1. des Johannes-Briefes", "2. des Johannes-Briefes", "3. des Johannes-Briefes", "Brief des Judas", "Offenbarung des Johannes", "Andere"}
    ''' <summary>
    ''' 72 slots, numbered 0 to 71. BibleBookInfo copies indices 0 to 66 into it, so slots 67 to 71
    ''' keep whatever they held before, which is Nothing on the first run. A source table with an
    ''' upper bound above 71 would index past the end of this array.
    ''' </summary>
    Public NameBook(71) As String
    ''' <summary>
    ''' Fills every table. It must run before any table is read, or each element is still
    ''' Nothing. It only assigns fixed values, so calling it again rewrites the same data. Index
    ''' 0 is never set in any table.
    ''' Loads NameBook from the table picked by the registry language setting (1, 2 or 3). Any other
    ''' value leaves NameBook as it was, or all Nothing on first run. CByte throws if the stored
    ''' value is not a number in 0..255.
    ''' </summary>
    Public Sub BibleBookInfo()
        'Name of every Book
        NameBook_Fa(1) = ChrW(&H81) & "پیدایش"
        NameBook_Fa(2) = "خروج"
        NameBook_Fa(3) = "لاویان"
        NameBook_Fa(4) = "اعداد"
        NameBook_Fa(5) = "تثنیه"
        NameBook_Fa(6) = "یوشع"
        NameBook_Fa(7) = "داوران"
        NameBook_Fa(8) = "روت"
        NameBook_Fa(9) = "اول سموئیل"
        NameBook_Fa(10) = "دوم سموئیل"
        NameBook_Fa(11) = "اول پادشاهان"
        NameBook_Fa(12) = "دوم پادشاهان"
        NameBook_Fa(13) = "اول تواریخ"
        NameBook_Fa(14) = "دوم تواریخ"
        NameBook_Fa(15) = "عزرا"
        NameBook_Fa(16) = "نحمیا"
        NameBook_Fa(17) = "استر"
        NameBook_Fa(18) = "ایوب"
        NameBook_Fa(19) = "مزامیر"
        NameBook_Fa(20) = "امثال سلیمان"
        NameBook_Fa(21) = "جامعه"
        NameBook_Fa(22) = "غزل غزلهای سلیمان"
        NameBook_Fa(23) = "اشعیا"
        NameBook_Fa(24) = "ارمیا"
        NameBook_Fa(25) = "مراثی ارمیا"
        NameBook_Fa(26) = "حزقیال"
        NameBook_Fa(27) = "دانیال"
        NameBook_Fa(28) = "هوشع"
        NameBook_Fa(29) = "یوئیل"
        NameBook_Fa(30) = "عاموس"
        NameBook_Fa(31) = "عوبدیا"
        NameBook_Fa(32) = "یونس"
        NameBook_Fa(33) = "میکاه"
        NameBook_Fa(34) = "ناحوم"
        NameBook_Fa(35) = "حبقوق"
        NameBook_Fa(36) = "صفنیا"
        NameBook_Fa(37) = "حجی"
        NameBook_Fa(38) = "زکریا"
        NameBook_Fa(39) = "ملاکی"
        NameBook_Fa(40) = "انجیل متی"
        NameBook_Fa(41) = "انجیل مرقس"
        NameBook_Fa(42) = "انجیل لوقا"
        NameBook_Fa(43) = "انجیل یوحنا"
        NameBook_Fa(44) = "اعمال رسولان"
        NameBook_Fa(45) = "رومیان"
        NameBook_Fa(46) = "اول قرنتیان"
        NameBook_Fa(47) = "دوم قرنتیان"
        NameBook_Fa(48) = "غلاطیان"
        NameBook_Fa(49) = "افسسیان"
        NameBook_Fa(50) = "فیلیپیان"
        NameBook_Fa(51) = "کولسیان"
        NameBook_Fa(52) = "اول تسالونیکیان"
        NameBook_Fa(53) = "دوم تسالونیکیان"
        NameBook_Fa(54) = "اول تیموتائوس"
        NameBook_Fa(55) = "دوم تیموتائوس"
        NameBook_Fa(56) = "رساله تیطس"
        NameBook_Fa(57) = "فلیمون"
        NameBook_Fa(58) = "رساله به عبرانیان"
        NameBook_Fa(59) = "رساله یعقوب"
        NameBook_Fa(60) = "رساله اول پطرس"
        NameBook_Fa(61) = "رساله دوم پطرس"
        NameBook_Fa(62) = "رساله اول یوحنا"
        NameBook_Fa(63) = "رساله دوم یوحنا"
        NameBook_Fa(64) = "رساله سوم یوحنا"
        NameBook_Fa(65) = "رساله یهودا"
        NameBook_Fa(66) = "مکاشفه"
        'Name of Book in short
        NameBook_Fa_Short(1) = "پیدا"
        NameBook_Fa_Short(2) = "خرو"
        NameBook_Fa_Short(3) = "لاو"
        NameBook_Fa_Short(4) = "اعد"
        NameBook_Fa_Short(5) = "تثن"
        NameBook_Fa_Short(6) = "یوش"
        NameBook_Fa_Short(7) = "داو"
        NameBook_Fa_Short(8) = "روت"
        NameBook_Fa_Short(9) = "1سمو"
        NameBook_Fa_Short(10) = "2سمو"
        NameBook_Fa_Short(11) = "1پاد"
        NameBook_Fa_Short(12) = "2پاد"
        NameBook_Fa_Short(13) = "1توا"
        NameBook_Fa_Short(14) = "2توا"
        NameBook_Fa_Short(15) = "عزر"
        NameBook_Fa_Short(16) = "نحم"
        NameBook_Fa_Short(17) = "استر"
        NameBook_Fa_Short(18) = "ایو"
        NameBook_Fa_Short(19) = "مزام"
        NameBook_Fa_Short(20) = "امث"
        NameBook_Fa_Short(21) = "جام"
        NameBook_Fa_Short(22) = "غزل"
        NameBook_Fa_Short(23) = "اشع"
        NameBook_Fa_Short(24) = "ارم"
        NameBook_Fa_Short(25) = "مراث"
        NameBook_Fa_Short(26) = "حزق"
        NameBook_Fa_Short(27) = "دان"
        NameBook_Fa_Short(28) = "هوش"
        NameBook_Fa_Short(29) = "یول"
        NameBook_Fa_Short(30) = "عام"
        NameBook_Fa_Short(31) = "عوب"
        NameBook_Fa_Short(32) = "یون"
        NameBook_Fa_Short(33) = "میک"
        NameBook_Fa_Short(34) = "ناح"
        NameBook_Fa_Short(35) = "حبق"
        NameBook_Fa_Short(36) = "صفن"
        NameBook_Fa_Short(37) = "حجی"
        NameBook_Fa_Short(38) = "زکر"
        NameBook_Fa_Short(39) = "ملا"
        NameBook_Fa_Short(40) = "متی"
        NameBook_Fa_Short(41) = "مرق"
        NameBook_Fa_Short(42) = "لو"
        NameBook_Fa_Short(43) = "یوح"
        NameBook_Fa_Short(44) = "اعما"
        NameBook_Fa_Short(45) = "روم"
        NameBook_Fa_Short(46) = "1قرن"
        NameBook_Fa_Short(47) = "2قرن"
        NameBook_Fa_Short(48) = "غلا"
        NameBook_Fa_Short(49) = "افس"
        NameBook_Fa_Short(50) = "فیلپ"
        NameBook_Fa_Short(51) = "کول"
        NameBook_Fa_Short(52) = "1تسا"
        NameBook_Fa_Short(53) = "2تسا"
        NameBook_Fa_Short(54) = "1تیمو"
        NameBook_Fa_Short(55) = "2تیمو"
        NameBook_Fa_Short(56) = "تیط"
        NameBook_Fa_Short(57) = "فلیم"
        NameBook_Fa_Short(58) = "عبر"
        NameBook_Fa_Short(59) = "یعق"
        NameBook_Fa_Short(60) = "1پطر"
        NameBook_Fa_Short(61) = "2پطر"
        NameBook_Fa_Short(62) = "1یوح"
        NameBook_Fa_Short(63) = "2یوح"
        NameBook_Fa_Short(64) = "3یوح"
        NameBook_Fa_Short(65) = "یهو"
        NameBook_Fa_Short(66) = "مکا"
        'Name of English book
        NameBook_EN(1) = "Genesis"
        NameBook_EN(2) = "Exodus"
        NameBook_EN(3) = "Leviticus"
        NameBook_EN(4) = "Numbers"
        NameBook_EN(5) = "Deuteronomy"
        NameBook_EN(6) = "Joshua"
        NameBook_EN(7) = "Judges"
        NameBook_EN(8) = "Ruth"
        NameBook_EN(9) = "1 Samuel"
        NameBook_EN(10) = "2 Samuel"
        NameBook_EN(11) = "1 Kings"
        NameBook_EN(12) = "2 Kings"
        NameBook_EN(13) = "1 Chronicles"
        NameBook_EN(14) = "2 Chronicles"
        NameBook_EN(15) = "Ezra"
        NameBook_EN(16) = "Nehemiah"
        NameBook_EN(17) = "Esther"
        NameBook_EN(18) = "Job"
        NameBook_EN(19) = "Psalms"
        NameBook_EN(20) = "Proverbs"
        NameBook_EN(21) = "Ecclesiastes"
        NameBook_EN(22) = "Song of Songs"
        NameBook_EN(23) = "Isaiah"
        NameBook_EN(24) = "Jeremiah"
        NameBook_EN(25) = "Lamentations"
        NameBook_EN(26) = "Ezekiel"
        NameBook_EN(27) = "Daniel"
        NameBook_EN(28) = "Hosea"
        NameBook_EN(29) = "Joel"
        NameBook_EN(30) = "Amos"
        NameBook_EN(31) = "Obadiah"
        NameBook_EN(32) = "Jonah"
        NameBook_EN(33) = "Micah"
        NameBook_EN(34) = "Nahum"
        NameBook_EN(35) = "Habakkuk"
        NameBook_EN(36) = "Zephaniah"
        NameBook_EN(37) = "Haggai"
        NameBook_EN(38) = "Zechariah"
        NameBook_EN(39) = "Malachi"
        NameBook_EN(40) = "Matthew"
        NameBook_EN(41) = "Mark"
        NameBook_EN(42) = "Luke"
        NameBook_EN(43) = "John"
        NameBook_EN(44) = "Acts"
        NameBook_EN(45) = "Romans"
        NameBook_EN(46) = "1 Corinthians"
        NameBook_EN(47) = "2 Corinthians"
        NameBook_EN(48) = "Galatians"
        NameBook_EN(49) = "Ephesians"
        NameBook_EN(50) = "Philippians"
        NameBook_EN(51) = "Colossians"
        NameBook_EN(52) = "1 Thessalonians"
        NameBook_EN(53) = "2 Thessalonians"
        NameBook_EN(54) = "1 Timothy"
        NameBook_EN(55) = "2 Timothy"
        NameBook_EN(56) = "Titus"
        NameBook_EN(57) = "Philemon"
        NameBook_EN(58) = "Hebrews"
        NameBook_EN(59) = "James"
        NameBook_EN(60) = "1 Peter"
        NameBook_EN(61) = "2 Peter"
        NameBook_EN(62) = "1 John"
        NameBook_EN(63) = "2 John"
        NameBook_EN(64) = "3 John"
        NameBook_EN(65) = "Jude"
        NameBook_EN(66) = "Revelation"
        'Name of English book in short
        NameBook_EN_Short(1) = "Gen"
        NameBook_EN_Short(2) = "Exod"
        NameBook_EN_Short(3) = "Lev"
        NameBook_EN_Short(4) = "Num"
        NameBook_EN_Short(5) = "Deut"
        NameBook_EN_Short(6) = "Josh"
        NameBook_EN_Short(7) = "Judg"
        NameBook_EN_Short(8) = "Ruth"
        NameBook_EN_Short(9) = "1Sam"
        NameBook_EN_Short(10) = "2Sam"
        NameBook_EN_Short(11) = "1Kgs"
        NameBook_EN_Short(12) = "2Kgs"
        NameBook_EN_Short(13) = "1Chr"
        NameBook_EN_Short(14) = "2Chr"
        NameBook_EN_Short(15) = "Ezra"
        NameBook_EN_Short(16) = "Neh"
        NameBook_EN_Short(17) = "Esth"
        NameBook_EN_Short(18) = "Job"
        NameBook_EN_Short(19) = "Ps"
        NameBook_EN_Short(20) = "Prov"
        NameBook_EN_Short(21) = "Eccl"
        NameBook_EN_Short(22) = "Song"
        NameBook_EN_Short(23) = "Isa"
        NameBook_EN_Short(24) = "Jer"
        NameBook_EN_Short(25) = "Lam"
        NameBook_EN_Short(26) = "Ezek"
        NameBook_EN_Short(27) = "Dan"
        NameBook_EN_Short(28) = "Hos"
        NameBook_EN_Short(29) = "Joel"
        NameBook_EN_Short(30) = "Amos"
        NameBook_EN_Short(31) = "Obad"
        NameBook_EN_Short(32) = "Jonah"
        NameBook_EN_Short(33) = "Mic"
        NameBook_EN_Short(34) = "Nah"
        NameBook_EN_Short(35) = "Hab"
        NameBook_EN_Short(36) = "Zeph"
        NameBook_EN_Short(37) = "Hag"
        NameBook_EN_Short(38) = "Zech"
        NameBook_EN_Short(39) = "Mal"
        NameBook_EN_Short(40) = "Matt"
        NameBook_EN_Short(41) = "Mark"
        NameBook_EN_Short(42) = "Luke"
        NameBook_EN_Short(43) = "John"
        NameBook_EN_Short(44) = "Acts"
        NameBook_EN_Short(45) = "Rom"
        NameBook_EN_Short(46) = "1Cor"
        NameBook_EN_Short(47) = "2Cor"
        NameBook_EN_Short(48) = "Gal"
        NameBook_EN_Short(49) = "Eph"
        NameBook_EN_Short(50) = "Phil"
        NameBook_EN_Short(51) = "Col"
        NameBook_EN_Short(52) = "1Thess"
        NameBook_EN_Short(53) = "2Thess"
        NameBook_EN_Short(54) = "1Tim"
        NameBook_EN_Short(55) = "2Tim"
        NameBook_EN_Short(56) = "Titus"
        NameBook_EN_Short(57) = "Phlm"
        NameBook_EN_Short(58) = "Heb"
        NameBook_EN_Short(59) = "Jas"
        NameBook_EN_Short(60) = "1Pet"
        NameBook_EN_Short(61) = "2Pet"
        NameBook_EN_Short(62) = "1John"
        NameBook_EN_Short(63) = "2John"
        NameBook_EN_Short(64) = "3John"
        NameBook_EN_Short(65) = "Jude"
        NameBook_EN_Short(66) = "Rev"

        ' Each integer literal is stored into a String slot by implicit conversion, which compiles
        ' only while strict type checking is off. Book 1 gets 50, so its chapters run 1 to 50.
        ChapterCount(1) = 50
        ChapterCount(2) = 40
        ChapterCount(3) = 27
        ChapterCount(4) = 36
        ChapterCount(5) = 34
        ChapterCount(6) = 24
        ChapterCount(7) = 21
        ChapterCount(8) = 4
        ChapterCount(9) = 31
        ChapterCount(10) = 24
        ChapterCount(11) = 22
        ChapterCount(12) = 25
        ChapterCount(13) = 29
        ChapterCount(14) = 36
        ChapterCount(15) = 10
        ChapterCount(16) = 13
        ChapterCount(17) = 10
        ChapterCount(18) = 42
        ChapterCount(19) = 150
        ChapterCount(20) = 31
        ChapterCount(21) = 12
        ChapterCount(22) = 8
        ChapterCount(23) = 66
        ChapterCount(24) = 52
        ChapterCount(25) = 5
        ChapterCount(26) = 48
        ChapterCount(27) = 12
        ChapterCount(28) = 14
        ChapterCount(29) = 3
        ChapterCount(30) = 9
        ' Book 31 has a single chapter, as do books 57 and 63 to 65 further down, so for each of
        ' them the only valid chapter is 1.
        ChapterCount(31) = 1
        ChapterCount(32) = 4
        ChapterCount(33) = 7
        ChapterCount(34) = 3
        ChapterCount(35) = 3
        ChapterCount(36) = 3
        ChapterCount(37) = 2
        ChapterCount(38) = 14
        ChapterCount(39) = 4
        ChapterCount(40) = 28
        ChapterCount(41) = 16
        ChapterCount(42) = 24
        ChapterCount(43) = 21
        ChapterCount(44) = 28
        ChapterCount(45) = 16
        ChapterCount(46) = 16
        ChapterCount(47) = 13
        ChapterCount(48) = 6
        ChapterCount(49) = 6
        ChapterCount(50) = 4
        ChapterCount(51) = 4
        ChapterCount(52) = 5
        ChapterCount(53) = 3
        ChapterCount(54) = 6
        ChapterCount(55) = 4
        ChapterCount(56) = 3
        ChapterCount(57) = 1
        ChapterCount(58) = 13
        ChapterCount(59) = 5
        ChapterCount(60) = 5
        ChapterCount(61) = 3
        ChapterCount(62) = 5
        ChapterCount(63) = 1
        ChapterCount(64) = 1
        ChapterCount(65) = 1
        ' Last count. Adding or removing a book means resizing every (66) array and editing every
        ' case list below to match.
        ChapterCount(66) = 22

        ' The codes are written out as text, not computed, so changing their width means editing
        ' all 66 lines. Slot 0 stays Nothing, as in the other filled tables.
        NoBook(1) = "01"
        NoBook(2) = "02"
        NoBook(3) = "03"
        NoBook(4) = "04"
        NoBook(5) = "05"
        NoBook(6) = "06"
        NoBook(7) = "07"
        NoBook(8) = "08"
        NoBook(9) = "09"
        NoBook(10) = "10"
        NoBook(11) = "11"
        NoBook(12) = "12"
        NoBook(13) = "13"
        NoBook(14) = "14"
        NoBook(15) = "15"
        NoBook(16) = "16"
        NoBook(17) = "17"
        NoBook(18) = "18"
        NoBook(19) = "19"
        NoBook(20) = "20"
        NoBook(21) = "21"
        NoBook(22) = "22"
        NoBook(23) = "23"
        NoBook(24) = "24"
        NoBook(25) = "25"
        NoBook(26) = "26"
        NoBook(27) = "27"
        NoBook(28) = "28"
        NoBook(29) = "29"
        NoBook(30) = "30"
        NoBook(31) = "31"
        NoBook(32) = "32"
        NoBook(33) = "33"
        NoBook(34) = "34"
        NoBook(35) = "35"
        NoBook(36) = "36"
        NoBook(37) = "37"
        NoBook(38) = "38"
        NoBook(39) = "39"
        NoBook(40) = "40"
        NoBook(41) = "41"
        NoBook(42) = "42"
        NoBook(43) = "43"
        NoBook(44) = "44"
        NoBook(45) = "45"
        NoBook(46) = "46"
        NoBook(47) = "47"
        NoBook(48) = "48"
        NoBook(49) = "49"
        NoBook(50) = "50"
        NoBook(51) = "51"
        NoBook(52) = "52"
        NoBook(53) = "53"
        NoBook(54) = "54"
        NoBook(55) = "55"
        NoBook(56) = "56"
        NoBook(57) = "57"
        NoBook(58) = "58"
        NoBook(59) = "59"
        NoBook(60) = "60"
        NoBook(61) = "61"
        NoBook(62) = "62"
        NoBook(63) = "63"
        NoBook(64) = "64"
        NoBook(65) = "65"
        NoBook(66) = "66"
        ' The same registry value is passed to other code as lan and compared with "1" there, so 1
        ' means English both here and in readerverse2. CByte converts the text "2" to 2 before the
        ' cases are compared.
        Select Case CByte(SaveandLoad.windowsRegistersReader)
            Case 1
                ' UBound(NameBook_EN) is 66, so n runs from 0 to 66 and copies 67 slots, slot 0
                ' being Nothing. A Byte loop variable is enough as long as every bound stays at or
                ' below 255.
                For n As Byte = 0 To CByte(UBound(NameBook_En))
                    NameBook(n) = NameBook_En(n)
                Next
            Case 2
                ' Same copy from the full Persian table. Its slot 0 is Nothing as well, so
                ' NameBook(0) is Nothing after either of the first two cases.
                For n As Byte = 0 To CByte(UBound(NameBook_Fa))
                    NameBook(n) = NameBook_Fa(n)
                Next
            Case 3
                ' NameBook_Ar was filled where it is declared, and its first entry sits at index
                ' 0. As a result, NameBook(0) holds text after this case, unlike after the other
                ' two, and NameBook(n) receives entry n of that list.
                For n As Byte = 0 To CByte(UBound(NameBook_Ar))
                    NameBook(n) = NameBook_Ar(n)
                Next
        End Select


    End Sub
    '*****************************************************
    ' Codename : selectBook on farsi
    ' Purpose : Select Bible book number according to selected book calling
    ' Set up the variable for the bible book selected from UI in databank
    '*****************************************************
    Public Function selectbooknumber_FA(ByVal str As String) As Byte

        ' 0 means no match, and no book uses it, so callers can test for it. Matching is an exact
        ' text comparison with no trimming; BookOf trims before calling. The label for book 1
        ' carries the same ChrW(&H81) prefix as NameBook_Fa(1), so a name without that prefix
        ' returns 0, and the two must change together. The labels mirror NameBook_Fa one for one,
        ' so passing NameBook_Fa(19) returns 19.
        selectbooknumber_FA = 0
        ' A Nothing argument compares as an empty string, matches no label and leaves the result
        ' at 0. The labels are all distinct, so the order in which they are tried does not change
        ' the result.
        Select Case str

            ' 66 is number of books in bible
            Case ChrW(&H81) & "پیدایش"

                selectbooknumber_FA = 1

            Case "خروج"

                selectbooknumber_FA = 2

            Case "لاویان"

                selectbooknumber_FA = 3

            Case "اعداد"

                selectbooknumber_FA = 4

            Case "تثنیه"

                selectbooknumber_FA = 5

            Case "یوشع"

                selectbooknumber_FA = 6

            Case "داوران"

                selectbooknumber_FA = 7

            Case "روت"

                selectbooknumber_FA = 8

            Case "اول سموئیل"

                selectbooknumber_FA = 9

            Case "دوم سموئیل"

                selectbooknumber_FA = 10

            Case "اول پادشاهان"

                selectbooknumber_FA = 11

            Case "دوم پادشاهان"

                selectbooknumber_FA = 12

            Case "اول تواریخ"

                selectbooknumber_FA = 13

            Case "دوم تواریخ"

                selectbooknumber_FA = 14

            Case "عزرا"

                selectbooknumber_FA = 15

            Case "نحمیا"

                selectbooknumber_FA = 16

            Case "استر"

                selectbooknumber_FA = 17

            Case "ایوب"

                selectbooknumber_FA = 18

            Case "مزامیر"

                selectbooknumber_FA = 19

            Case "امثال سلیمان"

                selectbooknumber_FA = 20

            Case "جامعه"

                selectbooknumber_FA = 21

            Case "غزل غزلهای سلیمان"

                selectbooknumber_FA = 22

            Case "اشعیا"

                selectbooknumber_FA = 23

            Case "ارمیا"

                selectbooknumber_FA = 24

            Case "مراثی ارمیا"

                selectbooknumber_FA = 25

            Case "حزقیال"

                selectbooknumber_FA = 26

            Case "دانیال"

                selectbooknumber_FA = 27

            Case "هوشع"

                selectbooknumber_FA = 28

            Case "یوئیل"

                selectbooknumber_FA = 29

            Case "عاموس"

                selectbooknumber_FA = 30

            Case "عوبدیا"

                selectbooknumber_FA = 31

            Case "یونس"

                selectbooknumber_FA = 32

            Case "میکاه"

                selectbooknumber_FA = 33

            Case "ناحوم"

                selectbooknumber_FA = 34

            Case "حبقوق"

                selectbooknumber_FA = 35

            Case "صفنیا"

                selectbooknumber_FA = 36

            Case "حجی"

                selectbooknumber_FA = 37

            Case "زکریا"

                selectbooknumber_FA = 38

            Case "ملاکی"

                selectbooknumber_FA = 39

            Case "انجیل متی"

                selectbooknumber_FA = 40

            Case "انجیل مرقس"

                selectbooknumber_FA = 41

            Case "انجیل لوقا"

                selectbooknumber_FA = 42

            Case "انجیل یوحنا"

                selectbooknumber_FA = 43

            Case "اعمال رسولان"

                selectbooknumber_FA = 44

            Case "رومیان"

                selectbooknumber_FA = 45

            Case "اول قرنتیان"

                selectbooknumber_FA = 46

            Case "دوم قرنتیان"

                selectbooknumber_FA = 47

            Case "غلاطیان"

                selectbooknumber_FA = 48

            Case "افسسیان"

                selectbooknumber_FA = 49

            Case "فیلیپیان"

                selectbooknumber_FA = 50

            Case "کولسیان"

                selectbooknumber_FA = 51

            Case "اول تسالونیکیان"

                selectbooknumber_FA = 52

            Case "دوم تسالونیکیان"

                selectbooknumber_FA = 53

            Case "اول تیموتائوس"

                selectbooknumber_FA = 54

            Case "دوم تیموتائوس"

                selectbooknumber_FA = 55

            Case "رساله تیطس"

                selectbooknumber_FA = 56

            Case "فلیمون"

                selectbooknumber_FA = 57

            Case "رساله به عبرانیان"

                selectbooknumber_FA = 58

            Case "رساله یعقوب"

                selectbooknumber_FA = 59

            Case "رساله اول پطرس"

                selectbooknumber_FA = 60

            Case "رساله دوم پطرس"

                selectbooknumber_FA = 61

            Case "رساله اول یوحنا"

                selectbooknumber_FA = 62

            Case "رساله دوم یوحنا"

                selectbooknumber_FA = 63

            Case "رساله سوم یوحنا"

                selectbooknumber_FA = 64

            Case "رساله یهودا"

                selectbooknumber_FA = 65

            ' Last label. The result never exceeds 66, which fits the Byte return type.
            Case "مکاشفه"

                selectbooknumber_FA = 66
        End Select
    End Function
    ''' <summary>
    ''' Reverse of NameBook_Fa_Short: each label equals the table entry at the same index, so
    ''' passing NameBook_Fa_Short(n) returns n for n from 1 to 66, and any other text returns 0.
    ''' Matching is exact, so surrounding spaces make it fail. Three labels have the same text as in
    ''' selectbooknumber_FA and give the same number there, so trying either lookup first does not
    ''' change the book found.
    ''' </summary>
    Public Function selectbooknumber_FA_short(ByVal str As String) As Byte
        ' Set first, so every input that matches nothing, including Nothing or empty text, returns
        ' 0.
        selectbooknumber_FA_short = 0

        Select Case str

            Case "پیدا"

                selectbooknumber_FA_short = 1

            Case "خرو"

                selectbooknumber_FA_short = 2

            Case "لاو"

                selectbooknumber_FA_short = 3

            Case "اعد"

                selectbooknumber_FA_short = 4

            Case "تثن"

                selectbooknumber_FA_short = 5

            Case "یوش"

                selectbooknumber_FA_short = 6

            Case "داو"

                selectbooknumber_FA_short = 7

            ' This label's text is also the full name for book 8 in selectbooknumber_FA, and both
            ' functions return 8 for it.
            Case "روت"

                selectbooknumber_FA_short = 8

            Case "1سمو"

                selectbooknumber_FA_short = 9

            Case "2سمو"

                selectbooknumber_FA_short = 10

            Case "1پاد"

                selectbooknumber_FA_short = 11

            Case "2پاد"

                selectbooknumber_FA_short = 12

            Case "1توا"

                selectbooknumber_FA_short = 13

            Case "2توا"

                selectbooknumber_FA_short = 14

            Case "عزر"

                selectbooknumber_FA_short = 15

            Case "نحم"

                selectbooknumber_FA_short = 16

            Case "استر"

                selectbooknumber_FA_short = 17

            Case "ایو"

                selectbooknumber_FA_short = 18

            Case "مزام"

                selectbooknumber_FA_short = 19

            Case "امث"

                selectbooknumber_FA_short = 20

            Case "جام"

                selectbooknumber_FA_short = 21

            Case "غزل"

                selectbooknumber_FA_short = 22

            Case "اشع"

                selectbooknumber_FA_short = 23

            Case "ارم"

                selectbooknumber_FA_short = 24

            Case "مراث"

                selectbooknumber_FA_short = 25

            Case "حزق"

                selectbooknumber_FA_short = 26

            Case "دان"

                selectbooknumber_FA_short = 27

            Case "هوش"

                selectbooknumber_FA_short = 28

            Case "یول"

                selectbooknumber_FA_short = 29

            Case "عام"

                selectbooknumber_FA_short = 30

            Case "عوب"

                selectbooknumber_FA_short = 31

            Case "یون"

                selectbooknumber_FA_short = 32

            Case "میک"

                selectbooknumber_FA_short = 33

            Case "ناح"

                selectbooknumber_FA_short = 34

            Case "حبق"

                selectbooknumber_FA_short = 35

            Case "صفن"

                selectbooknumber_FA_short = 36

            Case "حجی"

                selectbooknumber_FA_short = 37

            Case "زکر"

                selectbooknumber_FA_short = 38

            Case "ملا"

                selectbooknumber_FA_short = 39

            Case "متی"

                selectbooknumber_FA_short = 40

            Case "مرق"

                selectbooknumber_FA_short = 41

            Case "لو"

                selectbooknumber_FA_short = 42

            Case "یوح"

                selectbooknumber_FA_short = 43

            Case "اعما"

                selectbooknumber_FA_short = 44

            Case "روم"

                selectbooknumber_FA_short = 45

            Case "1قرن"

                selectbooknumber_FA_short = 46

            Case "2قرن"

                selectbooknumber_FA_short = 47

            Case "غلا"

                selectbooknumber_FA_short = 48

            Case "افس"

                selectbooknumber_FA_short = 49

            Case "فیلپ"

                selectbooknumber_FA_short = 50

            Case "کول"

                selectbooknumber_FA_short = 51

            Case "1تسا"

                selectbooknumber_FA_short = 52

            Case "2تسا"

                selectbooknumber_FA_short = 53

            Case "1تیمو"

                selectbooknumber_FA_short = 54

            Case "2تیمو"

                selectbooknumber_FA_short = 55

            Case "تیط"

                selectbooknumber_FA_short = 56

            Case "فلیم"

                selectbooknumber_FA_short = 57

            Case "عبر"

                selectbooknumber_FA_short = 58

            Case "یعق"

                selectbooknumber_FA_short = 59

            Case "1پطر"

                selectbooknumber_FA_short = 60

            Case "2پطر"

                selectbooknumber_FA_short = 61

            Case "1یوح"

                selectbooknumber_FA_short = 62

            Case "2یوح"

                selectbooknumber_FA_short = 63

            Case "3یوح"

                selectbooknumber_FA_short = 64

            Case "یهو"

                selectbooknumber_FA_short = 65

            Case "مکا"

                selectbooknumber_FA_short = 66

        End Select
    End Function
    ''' <summary>
    ''' Reverse of NameBook_EN. The match is exact, case-sensitive under binary text comparison, and
    ''' spaces count. For example, "Psalms" gives 19, while "Psalm", "psalms" and "Psalms " all give
    ''' 0.
    ''' </summary>
    Public Function selectbooknumber(ByVal str As String) As Byte ' This sub for Default
        ' Stays 0 for any name not listed, including the short forms held in NameBook_EN_Short.
        selectbooknumber = 0
        Select Case str
            Case "Genesis"
                selectbooknumber = 1
            Case "Exodus"
                selectbooknumber = 2
            Case "Leviticus"
                selectbooknumber = 3
            Case "Numbers"
                selectbooknumber = 4
            Case "Deuteronomy"
                selectbooknumber = 5
            Case "Joshua"
                selectbooknumber = 6
            Case "Judges"
                selectbooknumber = 7
            Case "Ruth"
                selectbooknumber = 8
            ' Numbered books need the space: "1 Samuel" gives 9, but "1Samuel" gives 0.
            Case "1 Samuel"
                selectbooknumber = 9
            Case "2 Samuel"
                selectbooknumber = 10
            Case "1 Kings"
                selectbooknumber = 11
            Case "2 Kings"
                selectbooknumber = 12
            Case "1 Chronicles"
                selectbooknumber = 13
            Case "2 Chronicles"
                selectbooknumber = 14
            Case "Ezra"
                selectbooknumber = 15
            Case "Nehemiah"
                selectbooknumber = 16
            Case "Esther"
                selectbooknumber = 17
            Case "Job"
                selectbooknumber = 18
            Case "Psalms"
                selectbooknumber = 19
            Case "Proverbs"
                selectbooknumber = 20
            Case "Ecclesiastes"
                selectbooknumber = 21
            Case "Song of Songs"
                selectbooknumber = 22
            Case "Isaiah"
                selectbooknumber = 23
            Case "Jeremiah"
                selectbooknumber = 24
            Case "Lamentations"
                selectbooknumber = 25
            Case "Ezekiel"
                selectbooknumber = 26
            Case "Daniel"
                selectbooknumber = 27
            Case "Hosea"
                selectbooknumber = 28
            Case "Joel"
                selectbooknumber = 29
            Case "Amos"
                selectbooknumber = 30
            Case "Obadiah"
                selectbooknumber = 31
            Case "Jonah"
                selectbooknumber = 32
            Case "Micah"
                selectbooknumber = 33
            Case "Nahum"
                selectbooknumber = 34
            Case "Habakkuk"
                selectbooknumber = 35
            Case "Zephaniah"
                selectbooknumber = 36
            Case "Haggai"
                selectbooknumber = 37
            Case "Zechariah"
                selectbooknumber = 38
            Case "Malachi"
                selectbooknumber = 39
            Case "Matthew"
                selectbooknumber = 40
            Case "Mark"
                selectbooknumber = 41
            Case "Luke"
                selectbooknumber = 42
            Case "John"
                selectbooknumber = 43
            Case "Acts"
                selectbooknumber = 44
            Case "Romans"
                selectbooknumber = 45
            Case "1 Corinthians"
                selectbooknumber = 46
            Case "2 Corinthians"
                selectbooknumber = 47
            Case "Galatians"
                selectbooknumber = 48
            Case "Ephesians"
                selectbooknumber = 49
            Case "Philippians"
                selectbooknumber = 50
            Case "Colossians"
                selectbooknumber = 51
            Case "1 Thessalonians"
                selectbooknumber = 52
            Case "2 Thessalonians"
                selectbooknumber = 53
            Case "1 Timothy"
                selectbooknumber = 54
            Case "2 Timothy"
                selectbooknumber = 55
            Case "Titus"
                selectbooknumber = 56
            Case "Philemon"
                selectbooknumber = 57
            Case "Hebrews"
                selectbooknumber = 58
            Case "James"
                selectbooknumber = 59
            Case "1 Peter"
                selectbooknumber = 60
            Case "2 Peter"
                selectbooknumber = 61
            Case "1 John"
                selectbooknumber = 62
            Case "2 John"
                selectbooknumber = 63
            Case "3 John"
                selectbooknumber = 64
            Case "Jude"
                selectbooknumber = 65
            Case "Revelation"
                selectbooknumber = 66

        End Select
    End Function
End Module
