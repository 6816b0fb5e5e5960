' Holds fixed lookup data for a rail noise emission calculation as shared dictionaries nested in
' Schall03_12_Lw; they are built when the type is first used and are not changed in this file.
' Fahrzeugarten_Liste maps a short vehicle key to a Fahrzeugart built from a description, that
' same key, a category number and one more integer. The two hash lists map a composite
' "category;variant" string such as "10;5" or "2;V2" to text. Every non-"Fehler" value of the
' intern list is a key of Fahrzeugarten_Liste, while the other list prefixes a numbered label such
' as "10b.", and "0;0" gives "Fehler" in both. The remaining tables map integer keys, many of them
' non-contiguous, to Double arrays, and since all are Shared and mutable, a change made at run
' time is seen by every user of the class.
Option Strict Off
Option Explicit On


Imports Rechenkern


Partial Public Class LmE_Berechnung
    Partial Public Class Schall03_12_Lw

        ''' <summary>
        ''' Bretischneider 3.4.2
        ''' Mittlerer Schallleistungspegel Lw in dB(A) der 1. Oktave für 
        ''' Betrieb mit der Fahrzeugart m Fahrzeuge
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Fahrzeugarten_Liste As New Dictionary(Of String, Fahrzeugart) From _
            {{"HGV_TK", New Fahrzeugart("HGV-Triebkopf", "HGV_TK", 1, 4)}, _
             {"HGV_MS", New Fahrzeugart("HGV-Mittel/Steuerwagen, FzKat2", "HGV_MS", 2, 4)}, _
             {"HGV_MS_O_R", New Fahrzeugart("HGV-Mittel/Steuerwagen, FzKat2, ohne Radabsorber", "HGV_MS_O_R", 2, 4)}, _
             {"HGV_TZ_1", New Fahrzeugart("HGV-Triebzug, FzKat3, 1 System Z9", "HGV_TZ_1", 3, 32)}, _
             {"HGV_TZ_2", New Fahrzeugart("HGV-Triebzug, FzKat3, 2 Systeme Z10", "HGV_TZ_2", 3, 32)}, _
             {"HGV_TZ_3", New Fahrzeugart("HGV-Triebzug, FzKat3, 3 Systeme Z11", "HGV_TZ_3", 3, 32)}, _
             {"HGV_NZ", New Fahrzeugart("HGV-Neigezug, FzKat4", "HGV_NZ", 4, 28)}, _
             {"HGV_NZ_470", New Fahrzeugart("HGV-Neigezug, FzKat4 ETR 470", "HGV_NZ_470", 4, 28)}, _
             {"E_TZUG_SBAHN_WS", New Fahrzeugart("S-Bahn FzKat5 Wellensch. Z2", "E_TZUG_SBAHN_WS", 5, 10)}, _
             {"E_TZUG_SBAHN_RS", New Fahrzeugart("S-Bahn FzKat5 Radsch. Z5", "E_TZUG_SBAHN_RS", 5, 10)}, _
             {"V_Triebzug", New Fahrzeugart("V_Triebzug (VT), FzKat6", "V_Triebzug", 6, 6)}, _
             {"ELOK_KB", New Fahrzeugart("E-Lok, FzKat7 Klotzbremse Z2", "ELOK_KB", 7, 4)}, _
             {"ELOK_SB", New Fahrzeugart("E-Lok, FzKat7 Scheibenbremse Z5", "ELOK_SB", 7, 4)}, _
             {"DLOK", New Fahrzeugart("Diesellok (V-Lok), FzKat8", "DLOK", 8, 4)}, _
             {"RZW_KB", New Fahrzeugart("Reisezugwagen, FzKat9 Klotzbremse Z2", "RZW_KB", 9, 4)}, _
             {"RZW_SB", New Fahrzeugart("Reisezugwagen, FzKat9 Wellenscheibenbremse Z5", "RZW_SB", 9, 4)}, _
             {"GW_GGK", New Fahrzeugart("Güterwagen, FzKat10 Radsätze mit Grauguss-Klotzbremse Z2", "GW_GGK", 10, 4)}, _
                {"GW_VK", New Fahrzeugart("Güterwagen, FzKat10  Radsätze mit Verbundstoff-Klotzbremse Z5", "GW_VK", 10, 4)}, _
             {"GW_WS", New Fahrzeugart("Güterwagen, FzKat10  Radsätze mit Wellenscheibenbremse Z8", "GW_WS", 10, 4)}, _
             {"GW_RS", New Fahrzeugart("Güterwagen, FzKat10  Radsätze mit Radscheibenbremse (RoLa) Z11", "GW_RS", 10, 4)}, _
             {"KW_GGK", New Fahrzeugart("Güterwagen, FzKat10 Kesselwagen mit GG-Bremse Z15", "KW_GGK", 10, 4)}, _
             {"KW_KS", New Fahrzeugart("Güterwagen, FzKat10 Kesselwagen mit Verbundstoff-Klotzbremse Z18", "KW_KS", 10, 4)}, _
             {"KW_WS", New Fahrzeugart("Güterwagen, FzKat10 Kesselwagen mit Wellenscheibenbremse Z21", "KW_WS", 10, 4)}, _
             {"Straßenbahn_NF", New Fahrzeugart("Straßenbahn-Niederflurfahrzeuge, FzKat21 ", "Straßenbahn_NF", 21, 8)}, _
             {"Straßenbahn_NF_KLIMA", New Fahrzeugart("Straßenbahn-Niederflurfahrzeuge, FzKat21 Fahrzeuge mit Klimaanlage", "Straßenbahn_NF_KLIMA", 21, 8)}, _
             {"Straßenbahn-HF", New Fahrzeugart("Straßenbahn-Hochflurfahrzeuge, FzKat22", "Straßenbahn-HF", 22, 8)}, _
             {"U-Bahn", New Fahrzeugart("U-Bahn, FzKat23", "U-Bahn", 23, 8)}}

        ''' <summary>
        ''' Aufzählung nach Bretischneider 3.4
        ''' Mittlerer Schallleistungspegel Lw in dB(A) der 1. Oktave für 
        ''' Betrieb mit der Fahrzeugart m Fahrzeuge: siehe Tab.3.6
        '''  
        ''' Zur Abfrage der Listen des Schalls 03 siehe z.n. Hashliste Fahrzeugarten_Hashlist (Überstzung ins Deutsche der Listen des Schalls03
        ''' 
        ''' Fahrzeugkategorien nach Schall03 2012 (Beiblatt 1)
        ''' FzArt(Fzkat);variante 
        ''' </summary>
        ''' <remarks></remarks>
        Shared Fahrzeugarten_Hashlist As New Dictionary(Of String, String) From _
            {{"0;0", "Fehler"}, _
             {"1;0", "1. HGV_TK"}, _
             {"2;0", "2. HGV_MS"}, _
             {"2;V1", "2. HGV_MS"}, _
             {"2;V2", "2. HGV_MS_O_R"}, _
             {"3;9", "3a. HGV_TZ_1"}, _
             {"3;10", "3b. HGV_TZ_2"}, _
             {"3;11", "3c. HGV_TZ_3"}, _
             {"4;0", "4a. HGV_NZ"}, _
             {"4;V1", "4a. HGV_NZ"}, _
             {"4;V2", "4b. HGV_NZ_470"}, _
             {"5;2", "5a. E_TZUG_SBAHN_WS"}, _
             {"5;5", "5b. E_TZUG_SBAHN_RS"}, _
             {"6;0", "6. V_Triebzug"}, _
             {"7;2", "7a. ELOK_KB"}, _
             {"7;5", "7b. ELOK_SB"}, _
             {"8;0", "8. DLOK"}, _
             {"9;2", "9a. RZW_KB"}, _
             {"9;5", "9b. RZW_SB"}, _
             {"10;2", "10a. GW_GGK"}, _
             {"10;5", "10b. GW_VK"}, _
             {"10;8", "10c. GW_WS"}, _
             {"10;11", "10d. GW_RS"}, _
             {"10;15", "10e. KW_GGK"}, _
             {"10;18", "10f. KW_KS"}, _
             {"10;21", "10g. KW_WS"}, _
             {"21;0", "21a. Straßenbahn_NF"}, _
             {"21;V1", "21a. Straßenbahn_NF"}, _
             {"21;V2", "21b. Straßenbahn_NF_KLIMA"}, _
             {"22;0", "22. Straßenbahn-HF"}, _
             {"23;0", "23. U-Bahn"}}

        ''' <summary>
        ''' wie oben, zur Abfrage der Liste, z.B. im Listenkonverter
        ''' </summary>
        ''' <remarks></remarks>
        Shared Fahrzeugarten_Hashlist_intern As New Dictionary(Of String, String) From _
            {{"0;0", "Fehler"}, _
             {"1;0", "HGV_TK"}, _
             {"2;0", "HGV_MS"}, _
             {"2;V1", "HGV_MS"}, _
             {"2;V2", "HGV_MS_O_R"}, _
             {"3;9", "HGV_TZ_1"}, _
             {"3;10", "HGV_TZ_2"}, _
             {"3;11", "HGV_TZ_3"}, _
             {"4;0", "HGV_NZ"}, _
              {"4;V1", "HGV_NZ"}, _
             {"4;V2", "HGV_NZ_470"}, _
             {"5;2", "E_TZUG_SBAHN_WS"}, _
             {"5;5", "E_TZUG_SBAHN_RS"}, _
             {"6;0", "V_Triebzug"}, _
             {"7;2", "ELOK_KB"}, _
             {"7;5", "ELOK_SB"}, _
             {"8;0", "DLOK"}, _
             {"9;2", "RZW_KB"}, _
             {"9;5", "RZW_SB"}, _
             {"10;2", "GW_GGK"}, _
             {"10;5", "GW_VK"}, _
             {"10;8", "GW_WS"}, _
             {"10;11", "GW_RS"}, _
             {"10;15", "KW_GGK"}, _
             {"10;18", "KW_KS"}, _
             {"10;21", "KW_WS"}, _
             {"21;0", "Straßenbahn_NF"}, _
             {"21;V1", "Straßenbahn_NF"}, _
             {"21;V2", "Straßenbahn_NF_KLIMA"}, _
             {"22;0", "Straßenbahn-HF"}, _
             {"23;0", "U-Bahn"}}


        ''' <summary>
        ''' Rows are keyed 2 to 5, and each has nine entries with a first entry of 0. Only row 2
        ''' varies over indexes 1 to 8 (from -5 up to 25). Rows 3, 4 and 5 repeat one value
        ''' throughout (50, -10 and 20), so any index from 1 to 8 returns the same number. Key 1 is
        ''' absent, so an unchecked lookup with 1 raises KeyNotFoundException.
        ''' </summary>
        Shared TabGeschwF_b As New Dictionary(Of Integer, Double()) From _
            {{2, New Double() {0, -5, -5, -5, 0, 10, 25, 25, 25}}, _
             {3, New Double() {0, 50, 50, 50, 50, 50, 50, 50, 50}}, _
             {4, New Double() {0, -10, -10, -10, -10, -10, -10, -10, -10}}, _
             {5, New Double() {0, 20, 20, 20, 20, 20, 20, 20, 20}}}
        ''' <summary>
        ''' This is the STB counterpart of TabGeschwF_b, with keys 1 to 3 and the same nine-entry,
        ''' leading-0 shape. Row 3 is constant at -10, like row 4 of TabGeschwF_b. Rows 1 and 2 vary
        ''' by position; for example, row 2 at index 5 gives 30.
        ''' </summary>
        Shared TabGeschwF_STB_b As New Dictionary(Of Integer, Double()) From _
            {{1, New Double() {0, 0, 0, -5, 5, 20, 15, 15, 20}}, _
             {2, New Double() {0, 15, 10, 20, 20, 30, 25, 25, 20}}, _
             {3, New Double() {0, -10, -10, -10, -10, -10, -10, -10, -10}}}
        ''' <summary>
        ''' Six rows are keyed 1 to 6, each with nine entries and a first entry of 0. Rows 1 and 3
        ''' are identical (7 at index 4, 3 at index 5, zero elsewhere). Rows 2 and 6 are also
        ''' identical (1 at every index from 1 to 8). Editing one row of a pair leaves its twin
        ''' unchanged. Row 4 is the only row with negative entries (-2, -2, -3 at indexes 4 to 6).
        ''' </summary>
        Shared TabPegelkorr_c1 As New Dictionary(Of Integer, Double()) From _
            {{1, New Double() {0, 0, 0, 0, 7, 3, 0, 0, 0}}, _
             {2, New Double() {0, 1, 1, 1, 1, 1, 1, 1, 1}}, _
             {3, New Double() {0, 0, 0, 0, 7, 3, 0, 0, 0}}, _
             {4, New Double() {0, 0, 0, 0, -2, -2, -3, 0, 0}}, _
             {5, New Double() {0, 0, 0, 0, 8, 4, 0, 0, 0}}, _
             {6, New Double() {0, 1, 1, 1, 1, 1, 1, 1, 1}}}
        ''' <summary>
        ''' Three rows are keyed 1 to 3, with the nine-entry, leading-0 shape of TabPegelkorr_c1.
        ''' Unlike that table, most entries here are nonzero. Row 1 is all positive and row 2 all
        ''' negative from index 1 to 8 (e.g. -4 at index 2). Row 3 starts at 1 and is negative from
        ''' index 2 on.
        ''' </summary>
        Shared TabPegelkorr_STB_c1 As New Dictionary(Of Integer, Double()) From _
            {{1, New Double() {0, 2, 3, 2, 5, 8, 4, 2, 1}}, _
             {2, New Double() {0, -2, -4, -3, -1, -1, -1, -1, -3}}, _
             {3, New Double() {0, 1, -1, -3, -4, -4, -7, -7, -5}}}
        ''' <summary>
        ''' Four rows are keyed 1 to 4, each with nine entries. Unlike the other nine-entry tables,
        ''' index 0 is not 0 here but 1 (or 2 in row 3). Indexes 1 to 3 and index 8 are 0 in every
        ''' row, so the nonzero values sit only at indexes 4 to 7, e.g. -4, -5, -5, -4 in row 1.
        ''' </summary>
        Shared TabPegelkorr_c2 As New Dictionary(Of Integer, Double()) From _
            {{1, New Double() {1, 0, 0, 0, -4, -5, -5, -4, 0}}, _
             {2, New Double() {1, 0, 0, 0, -2, -3, -3, 0, 0}}, _
             {3, New Double() {2, 0, 0, 0, -1, -3, -2, 0, 0}}, _
             {4, New Double() {1, 0, 0, 0, -3, -4, -5, 0, 0}}}
        ''' <summary>
        ''' Each row has ten entries, and the keys are 2, 3, 6, 7, 8, 11, 12 and 15, so a key is not
        ''' a position. The first entry is a small integer rising with the key (1 to 11 here), the
        ''' next eight are negative, and the last is positive. Across TabFz1 to TabFz10 a leading
        ''' integer often comes with the same eight middle values and only a different last entry.
        ''' For example, leading 1 goes with -50, -40, -24, -8, -3, -6, -11, -30.
        ''' </summary>
        Shared TabFz1 As New Dictionary(Of Integer, Double()) From _
            {{2, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 62}}, _
             {3, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 51}}, _
             {6, New Double() {5, -30, -21, -13, -9, -6, -4, -9, -17, 43}}, _
             {7, New Double() {6, -28, -21, -12, -9, -6, -4, -9, -17, 46}}, _
             {8, New Double() {7, -15, -8, -6, -6, -8, -14, -21, -32, 35}}, _
             {11, New Double() {8, -35, -24, -10, -5, -5, -8, -15, -26, 62}}, _
             {12, New Double() {9, -30, -22, -5, -4, -7, -11, -17, -26, 54}}, _
             {15, New Double() {11, -32, -24, -5, -4, -8, -12, -18, -29, 50}}}
        ''' <summary>
        ''' Five rows are keyed 3, 4, 7, 8 and 11. The rows under keys 3, 4 and 8 are exact copies
        ''' of TabFz1 keys 2, 3 and 8, last entry included (62, 51, 35). This shows the same row can
        ''' sit under different keys in different tables. The key 7 row (leading 6, last 29) and the
        ''' key 11 row (leading 8, last 44) differ from TabFz1's rows with those leading integers.
        ''' </summary>
        Shared TabFz2 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 62}}, _
             {4, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 51}}, _
             {7, New Double() {6, -21, -18, -15, -12, -5, -4, -10, -18, 29}}, _
             {8, New Double() {7, -15, -8, -6, -6, -8, -14, -21, -32, 35}}, _
             {11, New Double() {8, -35, -24, -13, -4, -5, -7, -14, -25, 44}}}
        ''' <summary>
        ''' Ten rows are keyed 3, 4, 7, 9, 10, 11, 12, 15, 16 and 19. Keys 9, 10 and 11 share
        ''' leading integer 6 and identical middle values, and differ only in the last entry (44,
        ''' 46, 47). These keys equal the variant numbers 9, 10 and 11 that the hash lists use for
        ''' category 3.
        ''' </summary>
        Shared TabFz3 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 73}}, _
             {4, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 62}}, _
             {7, New Double() {5, -30, -21, -13, -9, -6, -4, -9, -17, 41}}, _
             {9, New Double() {6, -27, -21, -12, -8, -5, -5, -11, -19, 44}}, _
             {10, New Double() {6, -27, -21, -12, -8, -5, -5, -11, -19, 46}}, _
             {11, New Double() {6, -27, -21, -12, -8, -5, -5, -11, -19, 47}}, _
             {12, New Double() {7, -16, -9, -7, -7, -7, -9, -12, -19, 45}}, _
             {15, New Double() {8, -35, -24, -13, -4, -5, -7, -14, -25, 56}}, _
             {16, New Double() {9, -35, -24, -10, -5, -5, -8, -15, -26, 62}}, _
             {19, New Double() {11, -32, -24, -5, -4, -8, -12, -18, -29, 53}}}
        ''' <summary>
        ''' Eight rows are keyed 3, 4, 7, 8, 9, 12, 13 and 16, with leading integers 1, 2, 5, 6, 7,
        ''' 8, 9, 11. The leading-1 and leading-2 rows repeat TabFz3's middle values but end one
        ''' lower (72 and 61 against 73 and 62). The tables are separate arrays, so each must be
        ''' edited on its own.
        ''' </summary>
        Shared TabFz4 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 72}}, _
             {4, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 61}}, _
             {7, New Double() {5, -30, -21, -13, -9, -6, -4, -9, -17, 41}}, _
             {8, New Double() {6, -28, -21, -12, -8, -5, -5, -11, -19, 47}}, _
             {9, New Double() {7, -16, -9, -7, -7, -7, -9, -12, -19, 44}}, _
             {12, New Double() {8, -35, -24, -13, -4, -5, -7, -14, -25, 52}}, _
             {13, New Double() {9, -35, -24, -10, -5, -5, -8, -15, -26, 59}}, _
             {16, New Double() {11, -32, -24, -5, -4, -8, -12, -18, -29, 49}}}
        ''' <summary>
        ''' Ten rows are keyed 3, 4, 6, 7, 10, 11, 12, 15, 16 and 19. Leading integers 1 and 2 each
        ''' appear twice, under keys 3/6 and 4/7, with identical middle values and last entries
        ''' 71/69 and 60/58. A row must therefore be found by key, because the leading integer alone
        ''' does not pick one.
        ''' </summary>
        Shared TabFz5 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 71}}, _
             {4, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 60}}, _
             {6, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 69}}, _
             {7, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 58}}, _
             {10, New Double() {5, -30, -21, -13, -9, -6, -4, -9, -17, 43}}, _
             {11, New Double() {6, -29, -22, -11, -7, -5, -5, -12, -20, 44}}, _
             {12, New Double() {7, -16, -9, -6, -6, -7, -11, -15, -22, 44}}, _
             {15, New Double() {8, -35, -24, -13, -4, -5, -7, -14, -25, 48}}, _
             {16, New Double() {9, -35, -24, -10, -5, -5, -8, -15, -26, 55}}, _
             {19, New Double() {11, -32, -24, -5, -4, -8, -12, -18, -29, 45}}}
        ''' <summary>
        ''' Every row has the same key and the same first nine entries as in TabFz5; only the last
        ''' entry differs. It is 5 higher for keys 3, 4, 6 and 7 (e.g. 71 becomes 76 under key 3).
        ''' It is 2 higher for the other six keys (e.g. 43 becomes 45 under key 10).
        ''' </summary>
        Shared TabFz5_RTR_470 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 76}}, _
             {4, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 65}}, _
             {6, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 74}}, _
             {7, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 63}}, _
             {10, New Double() {5, -30, -21, -13, -9, -6, -4, -9, -17, 45}}, _
             {11, New Double() {6, -29, -22, -11, -7, -5, -5, -12, -20, 46}}, _
             {12, New Double() {7, -16, -9, -6, -6, -7, -11, -15, -22, 46}}, _
             {15, New Double() {8, -35, -24, -13, -4, -5, -7, -14, -25, 50}}, _
             {16, New Double() {9, -35, -24, -10, -5, -5, -8, -15, -26, 57}}, _
             {19, New Double() {11, -32, -24, -5, -4, -8, -12, -18, -29, 47}}}
        ''' <summary>
        ''' Eight rows are keyed 3, 4, 7, 8, 11, 12, 15 and 16, with leading integers 1, 2, 6, 7, 8,
        ''' 9, 10, 11. Leading 10 appears only here and in TabFz8. Both times it carries the middle
        ''' values -12, -5, -4, -8, -12, -20, -30, -30, with last entry 42 here and 47 there.
        ''' </summary>
        Shared TabFz6 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 69}}, _
             {4, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 58}}, _
             {7, New Double() {6, -21, -18, -15, -12, -5, -4, -10, -18, 32}}, _
             {8, New Double() {7, -16, -9, -7, -7, -7, -9, -13, -20, 38}}, _
             {11, New Double() {8, -35, -24, -13, -4, -5, -7, -14, -25, 47}}, _
             {12, New Double() {9, -44, -17, -10, -5, -5, -7, -13, -20, 55}}, _
             {15, New Double() {10, -12, -5, -4, -8, -12, -20, -30, -30, 42}}, _
             {16, New Double() {11, -25, -16, -9, -5, -5, -8, -12, -20, 57}}}
        ''' <summary>
        ''' Ten rows follow the doubled leading-1 and leading-2 pattern of TabFz5 (keys 3/6 and
        ''' 4/7). The key 4 row does not repeat the key 7 row although both lead with 2. Key 4 holds
        ''' -40, -30, -22, -9, -3, -5, -15, -26 ending 71, against -50, -40, -25, ... ending 55
        ''' under key 7.
        ''' </summary>
        Shared TabFz7 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 67}}, _
             {4, New Double() {2, -40, -30, -22, -9, -3, -5, -15, -26, 71}}, _
             {6, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 66}}, _
             {7, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 55}}, _
             {10, New Double() {5, -30, -21, -13, -9, -6, -4, -9, -17, 43}}, _
             {11, New Double() {6, -29, -22, -12, -8, -5, -5, -10, -18, 49}}, _
             {12, New Double() {7, -15, -8, -6, -6, -8, -14, -21, -32, 40}}, _
             {15, New Double() {8, -28, -19, -6, -4, -6, -10, -14, -23, 61}}, _
             {16, New Double() {9, -30, -22, -5, -4, -7, -11, -17, -26, 54}}, _
             {19, New Double() {11, -32, -24, -5, -4, -8, -12, -18, -29, 50}}}
        ''' <summary>
        ''' Seven rows are keyed 3, 4, 7, 8, 11, 14 and 15. The rows under keys 3 and 4 equal
        ''' TabFz7's keys 3 and 4 exactly (last entries 67 and 71). Key 14 holds the leading-10 row
        ''' shared in form with TabFz6, and key 15 ends at 62.
        ''' </summary>
        Shared TabFz8 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 67}}, _
             {4, New Double() {2, -40, -30, -22, -9, -3, -5, -15, -26, 71}}, _
             {7, New Double() {6, -24, -20, -14, -13, -6, -4, -7, -14, 40}}, _
             {8, New Double() {7, -15, -8, -6, -6, -8, -14, -21, -32, 40}}, _
             {11, New Double() {8, -44, -17, -10, -5, -5, -7, -13, -20, 60}}, _
             {14, New Double() {10, -12, -5, -4, -8, -12, -20, -30, -30, 47}}, _
             {15, New Double() {11, -25, -16, -9, -5, -5, -8, -12, -20, 62}}}
        ''' <summary>
        ''' Seven rows are keyed 3, 4, 6, 7, 10, 11 and 14. Keys 3 and 6 hold identical rows
        ''' (leading 1, last 67). Keys 3 and 4 again match TabFz7 and TabFz8, so a change to these
        ''' values must be made in each table that carries them.
        ''' </summary>
        Shared TabFz9 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 67}}, _
             {4, New Double() {2, -40, -30, -22, -9, -3, -5, -15, -26, 71}}, _
             {6, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 67}}, _
             {7, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 56}}, _
             {10, New Double() {6, -21, -18, -15, -12, -5, -4, -10, -18, 29}}, _
             {11, New Double() {7, -15, -8, -6, -6, -8, -14, -21, -32, 40}}, _
             {14, New Double() {8, -35, -24, -13, -4, -5, -7, -14, -25, 44}}}
        ''' <summary>
        ''' The largest table has fifteen rows keyed 3 to 26 with gaps. The leading-1 rows (keys 3,
        ''' 6, 9, 12) are identical and all end 67. The leading-3 rows (16, 19, 22) are identical
        ''' and end 57. The leading-4 rows (17, 20, 23) share their first nine entries but end 61,
        ''' 48 and 46. Among the leading-2 rows, key 4 has TabFz7's -40, -30 middle values, while
        ''' keys 7, 10 and 13 have -50, -40 and end 58, 56, 61.
        ''' </summary>
        Shared TabFz10 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 67}}, _
             {4, New Double() {2, -40, -30, -22, -9, -3, -5, -15, -26, 71}}, _
             {6, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 67}}, _
             {7, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 58}}, _
             {9, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 67}}, _
             {10, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 56}}, _
             {12, New Double() {1, -50, -40, -24, -8, -3, -6, -11, -30, 67}}, _
             {13, New Double() {2, -50, -40, -25, -9, -4, -4, -11, -23, 61}}, _
             {16, New Double() {3, -29, -20, -19, -6, -5, -5, -17, -26, 57}}, _
             {17, New Double() {4, -28, -19, -18, -5, -4, -7, -17, -26, 61}}, _
             {19, New Double() {3, -29, -20, -19, -6, -5, -5, -17, -26, 57}}, _
             {20, New Double() {4, -28, -19, -18, -5, -4, -7, -17, -26, 48}}, _
             {22, New Double() {3, -29, -20, -19, -6, -5, -5, -17, -26, 57}}, _
             {23, New Double() {4, -28, -19, -18, -5, -4, -7, -17, -26, 46}}, _
             {26, New Double() {7, -15, -8, -6, -6, -8, -14, -21, -32, 40}}}
        ''' <summary>
        ''' Three rows are keyed 3, 4 and 7. Keys 3 and 4 differ only in the leading integer (1 and
        ''' 2) and both end 63. Their middle values (-34, -25, -20, ...) are not the -50, -40
        ''' pattern that leading 1 carries in TabFz1 to TabFz10.
        ''' </summary>
        Shared TabFz21 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -34, -25, -20, -10, -2, -7, -12, -20, 63}}, _
             {4, New Double() {2, -34, -25, -20, -10, -2, -7, -12, -20, 63}}, _
             {7, New Double() {4, -26, -15, -11, -8, -5, -6, -10, -11, 39}}}
        ''' <summary>
        ''' This table has the same layout as TabFz21: keys 3 and 4 differ only in the leading
        ''' integer and both end 63. The key 7 row leads with 3 where TabFz21 has 4, with the same
        ''' middle values and last entry 39.
        ''' </summary>
        Shared TabFz22 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -32, -23, -17, -11, -2, -7, -12, -19, 63}}, _
             {4, New Double() {2, -32, -23, -17, -11, -2, -7, -12, -19, 63}}, _
             {7, New Double() {3, -26, -15, -11, -8, -5, -6, -10, -11, 39}}}
        ''' <summary>
        ''' Keys 3 and 4 again differ only in the leading integer and both end 60. The key 7 row is
        ''' identical to TabFz22's, so a change to one table does not reach the other.
        ''' </summary>
        Shared TabFz23 As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {1, -34, -25, -13, -9, -4, -6, -10, -17, 60}}, _
             {4, New Double() {2, -34, -25, -13, -9, -4, -6, -10, -17, 60}}, _
             {7, New Double() {3, -26, -15, -11, -8, -5, -6, -10, -11, 39}}}
        ''' <summary>
        ''' A single row sits under key 2, so any other key raises KeyNotFoundException unless
        ''' checked with ContainsKey or TryGetValue. Its leading 1 comes with -27, -19, -12, ...,
        ''' unlike the leading-1 rows of the TabFz tables.
        ''' </summary>
        Shared TabKurvenf As New Dictionary(Of Integer, Double()) From _
            {{2, New Double() {1, -27, -19, -12, -10, -8, -5, -6, -8, 69}}}

        ''' <summary>
        ''' Nine rows are keyed 2, 3, 4, 6, 7, 9, 10, 11 and 12, with leading integers 2 to 10 in
        ''' key order. Keys 2 and 3 carry the same middle values with last entries 110 and 105. Keys
        ''' 7 and 9 do the same with 98 and 92.
        ''' </summary>
        Shared GleisbremsG As New Dictionary(Of Integer, Double()) From _
            {{2, New Double() {2, -56, -50, -42, -32, -24, -13, -1, -12, 110}}, _
             {3, New Double() {3, -56, -50, -42, -32, -24, -13, -1, -12, 105}}, _
             {4, New Double() {4, -53, -46, -36, -35, -33, -9, -2, -7, 88}}, _
             {6, New Double() {5, -28, -23, -18, -13, -9, -4, -9, 85}}, _
             {7, New Double() {6, -56, -52, -45, -41, -38, -9, -1, -13, 98}}, _
             {9, New Double() {7, -56, -52, -45, -41, -38, -9, -1, -13, 92}}, _
             {10, New Double() {8, -28, -18, -12, -7, -6, -7, -11, 83}}, _
             {11, New Double() {9, -38, -28, -23, -18, -15, -5, -3, -13, 98}}, _
             {12, New Double() {10, -29, -21, -9, -10, -8, -4, -9, -13, 72}}}
        ''' <summary>
        ''' This is a single-row table under key 1, like the other one-row tables that follow. Its
        ''' leading integer 11 continues the 2 to 10 of GleisbremsG, and Hemmschuhlaufg and
        ''' Auflaufstossg go on with 12, 13 and 14.
        ''' </summary>
        Shared Retarder_Verz As New Dictionary(Of Integer, Double()) From _
            {{1, New Double() {11, -11, -15, -15, -16, -9, -5, -15, 90}}}
        ''' <summary>
        ''' One row sits under key 1 with leading integer 2. GleisbremsG key 2 also leads with 2, so
        ''' a leading integer does not identify a row across tables.
        ''' </summary>
        Shared Retarder_Beharrungs As New Dictionary(Of Integer, Double()) From _
            {{1, New Double() {2, -28, -23, -16, -12, -9, -3, -8, -14}}}
        ''' <summary>
        ''' One row sits under key 1 with leading integer 3. Its following values differ from
        ''' Retarder_Beharrungs at several positions, e.g. -30 against -28 at index 1 and -6 against
        ''' -8 at index 7.
        ''' </summary>
        Shared Retarder_Rangieren_Beharrungs As New Dictionary(Of Integer, Double()) From _
            {{1, New Double() {3, -30, -26, -18, -12, -9, -3, -6, -13}}}
        ''' <summary>
        ''' One row sits under key 1 with leading integer 12, and key 1 is the only lookup that
        ''' succeeds.
        ''' </summary>
        Shared Hemmschuhlaufg As New Dictionary(Of Integer, Double()) From _
            {{1, New Double() {12, -41, -37, -16, -21, -18, -19, -7, 95}}}
        ''' <summary>
        ''' Two rows are keyed 3 and 4, with leading integers 13 and 14. Keys 1 and 2 are absent, so
        ''' an unchecked lookup for them fails with KeyNotFoundException.
        ''' </summary>
        Shared Auflaufstossg As New Dictionary(Of Integer, Double()) From _
            {{3, New Double() {13, -23, -15, -11, -11, -6, -5, -7, -13, 78}}, _
             {4, New Double() {14, -25, -18, -12, -11, -6, -4, -13, 91}}}
        ''' <summary>
        ''' One row sits under key 1 with leading integer 4 and last entry 75. Leading 4 is also
        ''' used by GleisbremsG key 4, whose entries differ.
        ''' </summary>
        Shared Anr_Abbremsen_looseWaagen As New Dictionary(Of Integer, Double()) From _
            {{1, New Double() {4, -26, -15, -13, -9, -6, -5, -7, -12, 75}}}

    End Class
End Class
