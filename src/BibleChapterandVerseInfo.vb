Imports System.Windows
''' <summary>
''' Shared book-name tables for each language, plus the current reading position (Booknumber,
''' Bookchapter, Versenumber) that the main window reads and shows.
''' </summary>
Module BibleChapterandVerseInfo


    ''' <summary>
    ''' Every table here is read by position, with the book number as a zero-based index. Inserting
    ''' or removing a name shifts every later book, so each table keeps the same order.
    ''' </summary>
    Public NameBook_En As String() = {"Genesis", "Exodus", "Leviticus", "Numbers", "Deuteronomy", "Joshua", "Judges", "Ruth", "1 Samuel", "2 Samuel", "1 Kings", "2 Kings", "1 Chronicles", "2 Chronicles", "Ezra", "Nehemiah", "Ester", "Job", "Psalm", "Proverbs", "Ecclesiastes", "Song of Songs", "Isaiah", "Jeremiah", "Lamentations of Jeremiah", "Ezeklel", "Daniel", "Hose", "Joel", "Amos", "Obadiah", "Jonah", "Micah", "Nahum", "Habakkuk", "Zephaniah", "Haggai", "Zechariah", "Malachi", "Powder New testament", "In Four Corners", "Action of the Apostles", "Romans", "Corinthians First", "Corinthians second", "Galatians", "Ephesians", "Philippians", "Colossians", "To Thessalonians first", "To Thessalonians second", "To Timothy I", "To second Timothy", "To Titus", "To Philemon", "Epistle to the Hebrews", "Epistle of James", "Peter First Letter", "Peter second letter", "First letter of John", "The second letter of John", "The third letter of John", "The Epistle of Jude", "Revelation of John", "Other"}
    Public NameBook_Ar As String() = {"التكوين", "الخروج", "اللاويين", "العدد", "التثنية", "یشوع", "القضاة", "راعوث", "صموئيل الاول", "صموئيل الثاني", "الملوک الاول", "الملوک الثانی", "اخبار الايام الاول", "اخبار الايام الثانی", "عزرا", "نحميا", "استر", "ايوب", "مزامير", "امثال", "جامعه", "نشيد الاناشيد", "اشعياء", "ارميا", "مراثی ارميا", "حزقيال", "دانيال", "هوشع", "ويل", "عاموس", "عوبديا", "يونان", "ميخا", "ناحوم", "حَبَقّوق", "صفنيا", "حجی", "زکريا", "ملاکی", "الانجيل بحسب متى", "الانجيل بحسب مرقس", "الانجيل بحسب لوقا", "الانجيل بحسب یوحنا", "اعمال الرسل", "رومیان", "کورنتيان الاولی", "کورنتيان الثانيه", "غلاطيان", "افسسيان", "فيلبيان", "کولسیان", "تسالونیکيان الاولی", "تسالونیکيان الثانيه", "تيموثاوس الاولی", "تيموثاوس الثانيه", "تيطس", "فلیمون", "العبرانيين", "يعقوب", "بطرس الاولی", "بطرس الثانيه", "یوحنای الاولی", "یوحنای الثانيه", "یوحنای الثالثه", "یهوذا", "رؤيا", "الاخری"}
    Public NameBook_Fa As String() = {"پيدايش", "خروج", "لاویان", "اعداد", "تثنيه", "يوشع", "داوران", "راعوت", "اول ساموئيل", "دوم ساموئيل", "اول پادشاهان", "دوم پادشاهان", "اول تواريخ", "دوم تواريخ", "عزرا", "نحميا", "استر", "ايوب", "مزامير", "امثال", "جامعه", "غزل غزلها", "اشعياء", "ارميا", "مراثي ارميا", "حزقيال", "دانيال", "هوشع", "يوئيل", "عاموس", "عبديا", "يونس", "ميخا", "ناحوم", "حبقوق", "صفنيا", "حجي", "زکريا", "ملاکي", "متى", "مرقس", "لوقا", "يوحنا", "اعمال رسولان", "رومیان", "اول قرنتیان", "دوم قرنتیان", "غلاطیان", "افسسیان", "فيلپيان", "کولسيان", "اول تسالونيکيان", "دوم تسالونيکيان", "اول تيموتاوس", "دوم تيموتاوس", "تيتوس", "فيليمون", "عبرانيان", "يعقوب", "اول پطرس", "دوم پطرس", "اول يوحنا", "دوم يوحنا", "سوم يوحنا", "يهودا", "مکاشفه یوحنا", "ديگر"}
    Public NameBook_Tr As String() = {"Tekvin", "Çıkış", "Levililer", "Sayılar", "Yasa", "Yeşu", "Hâkimler", "Rut", "1. Samuel", "2. Samuel", "1. Krallar", "2. Krallar", "1. Tarihler", "2. Tarihler", "Ezra", "Nehemya", "Ester", "Eyüp", "Mezmurlar", "Süleyman'ın Özdeyişleri", "Vaiz", "Özdeyişler", "Yeremya", "Ağıtlar", "Yeşaya", "Hezekiel", "Daniel", "Hoşea", "Yoel", "Amos", "Obadya", "Yunus", "Mika", "Nahum", "Habakkuk", "Sefanya", "Haggay", "Zekeriya", "Malaki", "Matta", "Markos", "Luka", "Yuhanna", "Havarilerin İşleri", "Romalılar", "1. Korintliler", "2. Korintliler", "Galatyalılar", "Efesliler", "Filipililer", "Koloseliler", "1. Selanikliler", "2. Selanikliler", "1. Timoteos", "2. Timoteos", "Titus", "Filimon", "İbraniler", "Yakup", "1. Petrus", "2. Petrus", "1. Yuhanna", "2. Yuhanna", "3. Yuhanna", "Yahuda", "Vahiy", "Diğer"}
    Public NameBook_EnF As String() = {"Gen", "Ex", "Lv", "Nm", "Dt", "Jos", "Ju", "Rt", "1S", "2S", "1R", "2R", "1Ch", "2Ch", "Ez", "Ne", "Est", "Job", "Ps", "Pr", "Ec", "So", "Is", "Jr", "Lm", "Ez", "Dn", "Os", "Jl", "Am", "Ab", "Jn", "Mi", "Nm", "Ha", "So", "Hg", "Zch", "Ml", "Mt", "Mc", "Lc", "Jn", "Ac", "Rm", "1Co", "2Co", "Gal", "Eph", "Ph", "Col", "1Th", "2Th", "1Tm", "2Tm", "Ti", "Phm", "Hb", "Js", "1Pr", "2Pr", "1Jn", "2Jn", "3Jn", "Jud", "Rv", "other"}
    Public NameBook_ArF As String() = {"تك", "خر", "لا", "عد", "تث", "يش", "قض", "را", "1صم", "2صم", "1مل", "2مل", "1اخ", "2اخ", "عز", "نح", "است", "اي", "مز", "ام", "جا", "نش", "اش", "اشعياء", "مر", "حز", "دا", "هو", "يو", "عا", "عب", "يون", "مي", "نا", "حب", "صف", "حج", "زك", "ملا", "مت", "مر", "لو", "يو", "اع", "رومية", "1کو", "2کو", "غل", "اف", "في", "کولوسيان", "1تس", "2تس", "1تي", "2تي", "تي", "فل", "عبرانيين", "يعقوب", "1پط", "2پط", "1يو", "2يو", "3يو", "يهو", "رؤ", "other"}
    Public NameBook_FaF As String() = {"پيدايش", "خروج", "لاويان", "اعداد", "تثنيه", "يوشع", "داوران", "راعوت", "1سم", "2سم", "1پاد", "2پاد", "1تا", "2تا", "عزرا", "نحميا", "استر", "ايوب", "مزامیر", "امثال", "جامعه", "غزل", "اشعياء", "ارميا", "مراثي", "حزقيال", "دانيال", "هوشغ", "يوئيل", "عاموس", "عوبديا", "يونس", "ميخا", "ناحوم", "حبقوق", "صفنيا", "حجی", "زکريا", "ملاکی", "متی", "مرقس", "لوقا", "يوحنا", "اعمال", "رومیان", "1قر", "2قر", "غلاطيان", "افسسيان", "فيليپيان", "کولسيان", "1تسا", "2تسا", "1تی", "2تی", "تيطس", "فليمون", "عبرانيان", "يعقوب", "1پطر", "2پطر", "1يو", "2يو", "3يو", "يهودا", "مکا", "other"}
    Public NameBook_TrF As String() = {"Var", "Çık", "Lev", "Say", "Yas", "Yeş", "Hak", "Rut", "1Sa", "2Sa", "1Kr", "2Kr", "1Tar", "2Tar", "Ezr", "Ne", "Est", "Eyb", "Mez", "Süleyman’ın", "Va", "Özd", "Yr", "Ağıtlar", "Yş", "Hez", "Dan", "Hşe", "Yow", "Amos", "Ob", "Yun", "Mi", "Nah", "Hab", "Sef", "Hg", "Za", "Mal", "Matta", "Markos", "Luka", "Yuhanna", "Elçilerin", "Rm", "1Kor", "2Kor", "Galatyalılar", "Efeslilere", "Filipililer", "Koloselilere", "1Sel", "2Sel", "1Tim", "2Tim", "Titus", "Filimon", "İbranilere", "Yakup", "1Pe", "2Pe", "1Yu", "2Yu", "3Yu", "Yahuda", " Vahiy", "Diğer"}
    Public NameBook_BL As String() = {"Genesis", "Еxodus", "Leviticus", "Numbers", "Deuteronomy", "Josefy", "Judges", "Ruth", "First Samuel", "The second Samuel", "First  Kings", "The second Kings", "The first  Kronikl", "Second Kronikl", "Ezra", "Nehemiah", "Ester", "Job", "Psallom", "Proverbs", "Freddy", "Song of songs", "Isaiah", "Jeremiah", "Lamentations of  Jeremiah", "Ezekiel", "Daniel", "Hosey", "Joel", "Amos", "Obadiah", "Jonas", "Micah", "Nahum", "Habakkuk", "Zephaniah", "Haggai", "Zechariah", "Malachi", "Gospel Matthewu", "Gospel Mark", "Gospel Luke", "Gospel Jon", "The New Testament", " To Romans", "To the the first Corinthians", "The second Corinthians", "To Galatians", "To Efesians", "To Flipyan", "To Kolosyan", "The first to Tesalonikiya", "The second to Tesalonikiya", "The first to Timoteo", "The second to Timoteo", "To Titus", "Philemona", "To Hebrew", "Jacob", "First Saint Petros", "The second Saint Petros", "The first adventure", "The second adventure", "The third adventure", "Juda", "The Revelation", "Other"}
    ''' <summary>
    ''' Names here come in consecutive pairs per book, so a position in this table does not match
    ''' the same position in the other tables.
    ''' </summary>
    Public NameBook_RA As String() = {"التكوین", "التکویں", "خروج", "خروج", "اللاویین", "اللاویین", "العدد", "العدد", "التثنیة", "التثنیة", "یوشع", "یوشع", "القضاة", "القضاة", "راعوث", "راعوث", "صموئیل الأول", "صموئیل الأول", "صموئیل الثانی", "صموئیل الثانی", "الملوک الأول", "الملوک الأول", "الملوک الثانی", "الملوک الثانی", "اخبار الایام الأول", "اخبار الایام الأول", "اخبار الأیام الثانی", "اخبار الأیام الثانی", "عزرا", "عزرا", "نحمیا", "نحمیا", "استر", "استر", "أیوب", "أیوب", "المزامیر", "المزامیر", "الأمثال", "الأمثال", "الجامعة", "الجامعة", "نشید الأنشاد", "نشید الأنشاد", "اشعیاء", "اشعیاء", "ارمیا", "ارمیا", "مراثی ارمیا", "مراثی ارمیا", "حزقیال", "حزقیال", "دانیال", "دانیال", "هوشع", "هوشع", "یوئیل", "یوئیل", "عاموس", "عاموس", "عبدیا", "عبدیا", "یونان", "یونان", "میخا", "میخا", "ناحوم", "ناحوم", "حبقوق", "حبقوق", "صفنیا", "صفنیا", "حجی", "حجی", "زکریا", "زکریا", "ملاکی", "ملاکی", "متى", "متى", "مرقس", "مرقس", "لوقا", "لوقا", "یوحنا", "یوحنا", "أعمال الرسل", "أعمال الرسل", "متى", "متى", "مرقس", "مرقس", "لوقا", "لوقا", "یوحنا", "یوحنا", "رومیين", "رومیين", "کو١", "کورنتيان الاولی", "کو٢", "کورنتيان الثانيه", "غلاطیین", "غلاطیین", "افسسیین", "افسسیین", "فيلبیین", "فيلبیين", "کولوسیان", "کولوسیان", "١تس", "تسالونیکيان الاولی", "٢تس", "تسالونیکيان الثانيه", "١تی", "تيموتاوس الاولی", "٢تی", "تيموتاوس الثانيه", "تی", "تی", "فليمون", "فليمون", "العبرانیين", "العبرانیين", "یعقوب", "١ بط", "بطرس الاولی", "٢ بط", "بطرس الثانيه", "یو ١", "یوحنای الاولی", "یو ٢", "یوحنای الثانيه", "یو ٣", "یوحنای الثالثه", "یهوذا", "یهوذا", "رؤيا", "رؤيا", "الاخری", "الاخری"}
    Public NameBook_De As String() = {"1. Mose", "2. Mose", "3. Mose", "4. Mose", "5. Mose", "Josua", "Richter", "Rut", "1. Samuel", "2. Samuel", "1. Könige", "2. Könige", "1. Chronik", "2. Chronik", "Esra", "Nehemia", "Ester", "Hiob", "Psalm", "Sprüche", "Prediger ", "Hoheslied", "Jesaja", "Jeremia", "Klagelieder", "Hesekiel", "Daniel", "Hosea", "Joël", "Amos", "Obadja", "Jona", "Micha", "Nahum", "Habakuk", "Zefanja", "Haggai", "Sacharja", "Maleachi", "Matthäusevangelium", "Markusevangelium", "Lukasevangelium", "Johannesevangelium", "Die Apostelgeschichte", "Brief an die Römer ", "1. Brief an die Korinther", "2. Brief an die Korinther", "Brief an die Galater", "Brief an die Epheser", "Brief an die Philipper", "Brief an die Kolosser", "1. Brief an die Tessalonicher", "2. Brief an die Tessalonicher", "1. Brief an Timotheus", "2. Brief an Timotheus", "Brief an Titus", "Brief an Philemon", "Brief an die Hebräerbrief", "Brief des Jakobus", "1. Brief des Petrus", "2. Brief des Petrus", "1. des Johannes-Briefes", "2. des Johannes-Briefes", "3. des Johannes-Briefes", "Brief des Judas", "Offenbarung des Johannes", "Andere"}
    ''' <summary>
    ''' Declared with upper bound 71, giving 72 slots (0..71). BibleBookInfo copies the chosen
    ''' language table into it. A source table longer than 72 entries would overflow it, and slots
    ''' past the end of a shorter table stay Nothing.
    ''' </summary>
    Public NameBook(71) As String
    ''' <summary>
    ''' Held as String. Assigning 0 stores "0", which Main later writes straight into the verse text
    ''' box.
    ''' </summary>
    Public Versenumber As String
    Public Bookchapter As String
    ''' <summary>
    ''' Byte, so it holds 0..255. Main uses it directly as an index into NameBook_Fa.
    ''' </summary>
    Public Booknumber As Byte

    ''' <summary>
    ''' Loads NameBook from the table picked by the registry language setting (1, 2 or 3). Any other
    ''' value leaves NameBook as it was, or all Nothing on first run. CByte throws if the stored
    ''' value is not a number in 0..255.
    ''' </summary>
    Sub BibleBookInfo()
        ' Resets the verse before the names are loaded, so any caller starts from verse "0".
        Versenumber = 0

        Select Case CByte(SaveandLoad.windowsRegistersReader)
            Case 1
                ' The copy is element by element into the fixed 72-slot array. Each branch copies
                ' only as many entries as its source table has.
                For n As Byte = 0 To CByte(UBound(NameBook_En))
                    NameBook(n) = NameBook_En(n)
                Next
            Case 2
                For n As Byte = 0 To CByte(UBound(NameBook_Fa))
                    NameBook(n) = NameBook_Fa(n)
                Next
            Case 3
                For n As Byte = 0 To CByte(UBound(NameBook_Ar))
                    NameBook(n) = NameBook_Ar(n)
                Next
        End Select


    End Sub

End Module
