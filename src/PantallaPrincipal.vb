''' <summary>
''' PantallaPrincipal is a form that edits a save file held entirely in the TheSave buffer. On load
''' it reads the file and fills the player and neighbor lists from fixed offsets. It builds the
''' 64x64 tile index in mapaPunteros and normalises some tile words. The map, pattern and combo-box
''' handlers then read and write TheSave directly, and player looks are kept in Players until
''' saving. SaveSAV_Click packs Players back, mirrors the first 90080 bytes into a second copy,
''' fixes a 16-bit checksum in each copy, writes the file over the original and exits.
''' </summary>
Public Class PantallaPrincipal

    ''' <summary>
    ''' One map cell: the byte offset in TheSave of its 16-bit tile word, and the character from the
    ''' Acres layout that colours its background.
    ''' </summary>
    Public Structure casillaMapa
        Public address As Integer
        Public background As Char
    End Structure
    ''' <summary>
    ''' Appearance values for one player, unpacked from two bytes of the save on load and packed
    ''' back into them on save.
    ''' </summary>
    Public Structure player
        Public name As String
        Public face As Byte
        Public hairStyle As Byte
        Public hairColor As Byte
        Public tan As Byte
    End Structure
    ''' <summary>
    ''' Path of the opened save; SaveSAV_Click writes back to this same path.
    ''' </summary>
    Dim archivo As String
    ''' <summary>
    ''' True when the opened file was 512 KiB; only the first 256 KiB is edited, and saving appends
    ''' 256 KiB of zeros so the file keeps its size.
    ''' </summary>
    Dim grande As Boolean = False
    ''' <summary>
    ''' Holds the first 256 KiB of the save file (512 * 1024 / 2 bytes), and every read and edit in
    ''' this form goes through it.
    ''' </summary>
    Dim TheSave(512 * 1024 / 2 - 1) As Byte
    ''' <summary>
    ''' Indexed (x, y) with x and y from 0 to 63; the declared bounds give 65 entries per side, and
    ''' row and column 64 are never filled.
    ''' </summary>
    Dim mapaPunteros(64, 64) As casillaMapa
    ''' <summary>
    ''' Display names picked by the byte stored for each neighbor; accionesIniciales may overwrite
    ''' entries line by line from animals.txt.
    ''' </summary>
    Public AnimalNames() As String = {"Cyrano", "Antonio", "Pango", "Anabelle", "Teddy", "Pinky", "Curt", "Chow", "Jay", "Robin", "Anchovy", "Twiggy", "Jitters", "Angus", "Rodeo", "Bob", "Mitzi", "Rosie", "Olivia", "Kiki", "Tangy", "Punchy", "Purrl", "Moe", "Kabuki", "Kid Cat", "Monique", "Tabby", "Bluebear", "Maple", "Poncho", "Pudge", "Kody", "Stitches", "Goose", "Benedict", "Egbert", "Patty", "Tipper", "Alfonso", "Alli", "Goldie", "Butch", "Lucky", "Biskit", "Bones", "Portia", "Walker", "Daisy", "Bill", "Joey", "Pate", "Maelle", "Deena", "Pompom", "Mallary", "Freckles", "Derwin", "Drake", "Opal", "Dizzy", "Big Top", "Eloise", "Margie", "Lily", "Ribbot", "Frobert", "Camofrog", "Drift", "Wart Jr.", "Puddles", "Jeremiah", "Chevre", "Nan", "Cesar", "Peewee", "Boone", "Rocco", "Buck", "Victoria", "Savannah", "Elmer", "Roscoe", "Yuka", "Alice", "Melba", "Kitt", "Mathilda", "Bud", "Elvis", "Dora", "Limberg", "Bella", "Bree", "Samson", "Rod", "Octavian", "Marina", "Queenie", "Gladys", "Apollo", "Amelia", "Pierce", "Aurora", "Roald", "Cube", "Hopper", "Friga", "Gwen", "Curly", "Truffles", "Rasher", "Hugh", "Lucy", "Bunnie", "Dotty", "Coco", "Snake", "Gaston", "Gabi", "Pippy", "Tiffany", "Genji", "Ruby", "Tank", "Rhonda", "Vesta", "Baabara", "Peanut", "Blaire", "Filbert", "Pecan", "Nibbles", "Agent S", "Caroline", "Sally", "Static", "Mint", "Rolf", "Rowan", "Chief", "Lobo", "Wolfgang", "Whitney", "Champ", "Nana", "Simon", "Tammi", "Monty", "Elise"}

    ''' <summary>
    ''' Each string is one acre layout of 256 characters, a 16x16 grid read row by row: W, S, P, B
    ''' and H get their own colours in mapa_Paint and a space leaves the grey backdrop. The acre
    ''' byte read by cargarPunteros picks the string.
    ''' </summary>
    Public Acres() As String = {"      WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWWWWWWWW      WWWWWWWWWW      WWWWWWWWWW      WWWWWWWWWW      WWWW            WWWW            WWWW            WWWW            WWWW            WWWW      ", _
                              "      WWWW            WWWW            WWWWW            WWWW            WWWWW           WWWWWW          WWWWWWWWW       WWWWWWWWW       WWWWWWWWW       WWWW WWWW       WWWW           WWWW            WWWW            WWWW            WWWW            WWWW      ", _
                              "                                                                                                WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW    WWWWW            WWWWW            WWWW            WWWW            WWWW            WWWW      ", _
                              "                                                                                                WWW       WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW  WWWWWWWWW         WWWWWW           WWWWW            WWWW            WWWW            WWWW      ", _
                              "                                                                                  WWWWWWW       WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW     WWWWWWWW        WWWWWW         WWWWW           WWWW           WWWWW           WWWW            WWWW      ", _
                              "                                                                   WWWWWW        WWWWWWWWWWWWW  WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW    WWWWWWWWWW      WWWWWWWW        WWWW            WWWW           WWWWW          WWWWW           WWWW            WWWW      ", _
                              "      WWWW            WWWW           WWWWW          WWWWWW         WWWWWWWW       WWWWWWWWWW    WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW WWWWWWWWWWWWWW   WWWWWWWW                                                                                                ", _
                              "      WWWW            WWWW           WWWWW           WWWW           WWWWW          WWWWWW       WWWWWWWWWW    WWWWWWWWWWWWW WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW       WWWWWWWW         WWWWW                                                                   ", _
                              "      WWWW            WWWW            WWWW            WWWW            WWWW           WWWWW      WWWWWWWWWWW     WWWWWWWWWWW     WWWWWWWWWWW     WWWWWWWWWWW           WWWWW            WWWW            WWWW           WWWWW           WWWW            WWWW      ", _
                              "      WWWW            WWWW           WWWWW           WWWW           WWWWW          WWWWWW       WWWWWWWWW       WWWWWWWWW       WWWWWWWWW       WWWW WWWW            WWWWW            WWWW            WWWW            WWWW            WWWW            WWWW      ", _
                              "PPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPP", _
                              "PPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPP", _
                              "PPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPP", _
                              "PPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPP", _
                              "PPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPP", _
                              "PPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPP", _
                              "PPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPP", _
                              "PPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPP", _
                              "PPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPP", _
                              "PPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPPP", _
                              "                                                                                                                                                                                                                                                                ", _
                              "                                                                                                                                                                                                                                                                ", _
                              "                                                                                                                                                                                                                                                                ", _
                              "                                                                                                                                                                                                                                                                ", _
                              "                                                                                                                                                           WWW            WWWW            WWWW            WWW                                                   ", _
                              "                                   WWW            WWWW            WWWW            WWW                                                                                                                                                                           ", _
                              "    PPPHPPPP         PPPPPP          PPPPPP                                                                                                                                                                                                                     ", _
                              "   PPPPHPPPP       PPPPPPPPP       PPPPPPPP                                                                                                                                                                                                                     ", _
                              "    PPPHPPPP        PPPPPPPP         PPPPPP                                            WWWW            WWWWW            WWWW                                                                                                                                    ", _
                              "                                                                                     PPPHPP          PPPPPP         PPPPPPPP        PPPPPPPP         PPPPPP          PPPPPP           PPPP            PPPP                                                      ", _
                              "                                                                                     PPPPHPPP        PPPPPPPP         PPPPPP          PPPPPP         PPPPPPPP        PPPPPPPP         PPPPPP          PPPPPP                                                    ", _
                              "                                                                                         PPHP            PPPP           PPPPPP      WWW PPPPPP     WWWW  PPPPPP    WWW  PPPPPPP         PPPPPP          PPPPPP                                                  ", _
                              "                                                                                     PPPPPP          PPHPPP         PPPPPPP         PPPPPP                                                                                                                      ", _
                              "                                                                                                                                                     PPPPPP          PPHPPP         PPPPPP          PPPPPP                                                      ", _
                              "                                                                                     PPHPPP          PPPPPP          PPPPP            PPPP         WW              WWWW            WWWW                                                                         ", _
                              "                                                                                                                                        PPHP         H PPPPP         PPPPPPP         PPPPPP         PPPPPPPP        PPPPPPPP                                    ", _
                              "                                                                                                                                      H PPPP            PPPHP        PPPPPPPP        PPPPPPPP         PPPPPPP         PPPPPP                                    ", _
                              "                                                                      H            PPPPPPPPPP      PPPPPPPPHPP    PPPPPPPPPPPP    PPPPPPPPPPPP           PPPP            PPPP                      WWWW            WWWW              WW                         ", _
                              "                                                    PPPPPPPP       PPPPPHPPPP      PPPPPPPPPP      HPPPPPPPPPP     PPPPPPPPPPP     PPPPPPPPPPP     PPPPPPPPPPP     PPPPPPPPPP       PPPPPPPPP       PPPPPPPP         PPPPPPP         PPPPPP                     ", _
                              "                                                    PPPPPPPP       PPPPPHPPPP      PPPPPPPPPP     PHPPPPPPPPP     PPPPPPPPPPPP    PPPPPPPPPPPP    PPPPPPPPPPPP     PPPPPPPPPP      PPPPPPPPPP       PPPPPPPP        PPPPPPPP         PPPPPP                     ", _
                              "                                                      PP              PH             PPPPPP       H  PPPPPPP        PPPPPPPP        PPPPPPPPP      PPPPPPPPPP      PPPPPPPPPP       PPPPPPPP        PPPPPPPP           PPPP            PPPP                     ", _
                              "                                                                                                                                                                      SSSSSS         SWWWWWWS   SSSSSWWWWWWWWSSSWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "                                                                                                                                                                                 SSS            SWWWSSS     SSSSWWWWWWW     WWWWWWWWWWWW   WWWWWWWWWWWWWWWWWWWWW", _
                              "                                                                                                                                                                                                SS        SSSSSSWW     SSSWWWWWWWWW   WWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "                                                                                                                                                        SSSSS      SS  SWWWWWS    SWWSSWWWWWWWS SSWWWWWWWWWWWWWSWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            WWWW            WWWW            WWWWW           WWWWW            WWWW            WWWW           WWWWW           WWWWW           WWWW            WWWW      SSS   WWWW    SSWWWW WWWWWW  WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            WWWW            WWWW            WWWWW            BBBB            BBBB            WWWW           WWWWW           WWWW            WWWW            WWWW      SS    WWWW    SSWWW  WWWWWW  WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWWW            WWWW            WWWW            WWWW         S  WWWW        SW  WWWW     SSSWW  WWWWW   SWWWWWWWWWWWWW WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            BBBB            BBBB            WWWW            WWWW            WWWWW            WWWW            WWWW            WWWW        S   WWWW       SW   WWWW     SSWWW WWWWW    SWWWWWWWWWWWW  WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            WWWW            WWWW            WWWW            WWWWW            WWWW            WWWW            WWWW           WWWWW          WWWWW           WWWW       SS   WWWW      SWWW WWWWWW    WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            WWWW            WWWW            WWWW            WWWWW            BBBB            BBBB            WWWW           WWWWW          WWWWW           WWWW       SS   WWWW     SSWWW WWWWWW   WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            WWWWW            WWWW            WWWW            WWWWW            WWWWW            WWWW            WWWW            WWWW            WWWW            WWWW   SSS      WWWW  SWWWS     WWWW  WWWWWW   WWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            WWWWW            WWWW            WWWW            WWWWW            WWWWW            BBBB            BBBB            WWWW            WWWW            WWWW   SSS      WWWW  SWWWSS    WWWW  WWWWWWW  WWWWW  WWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            WWWWW           WWWWWW          WWWWWWWWWW       WWWWWWWWW        WWWWWWWW         WWWWWWW                                           SS             SWWS  SS     SSSWWWWSSWW     WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            WWWWB           WWWBBB          WWBBBWWWWW       BBBWWWWWW        BWWWWWWW         WWWWWWW                                           SS             SWWS  SS     SSSWWWWSSWW     WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            WWWWW           WWWWWWWW        WWWWWWWWWW       WWWWWWWWW        WWWWWWWW             WWW                                   SSSSSSSS       SWWWWWWWWSSS  SSWWWWWWWWWWWWSSWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            WWWWW           WWWWWBBW        WWWWWBBWWW       WWWWBBWWW        WWWBBWWW             WWW                                   SSSSSSSS       SWWWWWWWWSSS  SSWWWWWWWWWWWWSSWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "                                                                WWWWWWW         WWWWWWWW        WWWWWWWWW       WWWWWWWWWW          WWWWWW           WWWWW            WWWW            WWWW      SSS   WWWW    SSWWWW WWWWWW  WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "                                                                WWWWWWW         WWWWWWWB        WWWWWWBBB       WWWWWBBBWW          BBBWWW           BWWWW            WWWW            WWWW      SSS   WWWW    SSWWW   WWWWW  WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "                                                                WWWWW           WWWWWW          WWWWWWW         WWWWWWWW          WWWWWWW          WWWWWW           WWWWW            WWWW  SSSS SS   WWWW  WWWWSWW   WWWW  WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "                                                                WWWWW           WWWWWW          WWWWWWB         WWWWWBBB          WWBBBWW          BBBWWW           BWWWW            WWWW   SSS SS   WWWW   WWWSWW   WWWWW WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW           WWWWW          WWWWWW      WWWWWWWWWW      WWWWWWWWW       WWWWWWWW        WWWWWWW                                                  SSSS           SWWWWS  SSS    SWWWWWWSSWWWSSSSWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW           BWWWW          BBBWWW      WWWWWBBBWW      WWWWWWBBB       WWWWWWWB        WWWWWWW                                                  SSSS           SWWWWS  SSS    SWWWWWWSSWWWSSSSWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            WWWW            WWWW      WWW  WWWWW      WWWWWWWWWW      WWWWWWWWWW      WWWWWWWWW         WWWWWW                                            SSSSSS      SSSSWWWWWWSSSSSSWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "      WWWW            WWWW            BBBB            BBBB      WWW  WWWWW      WWWWWWWWWW      WWWWWWWWWW      WWWWWWWWW         WWWWWW                                            SSSSSS      SSSSWWWWWWSSSSSSWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "                                                                             WWW        WWWWWWWW       WWWWWWWWW      WWWWWWWWWW     WWWWWWWWW       WWWWWW          WWWWW           WWWW       SS   WWWW     SSWW   WWWWW   WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "                                                                             WWW        WWWWWWWW       BWWWWWWWW      BBBWWWWWWW     WWBBBWWWW       WWWBBB          WWWWB           WWWW            WWWW    SSSWW   WWWWW  WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "                                                                           WWWWW          WWWWWW         WWWWWWW        WWWWWWWW        WWWWWW          WWWWW           WWWW      SS    WWWW    SSWW    WWWW  SSWWWW    WWWWWWWWWWWW    WWWWWWWWWWWWWWWWWWWWWWWW", _
                              "                                                                           WWWWW          BWWWWW         BBBWWWW        WWBBBWWW        WWWBBB          WWWWB           WWWW      SS    WWWW    SSWW    WWWW  SSWWWW    WWWWWWWWWWWWW  WWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW", _
                              "    WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW         WWWWWW           WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW      ", _
                              "    WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWW         WWWW            WWWW            WWWW            WWWW            WWWWW            WWWWW            WWWW            WWWW      ", _
                              "    WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW         WWWWWW          WWWWW          WWWWW           WWWW            WWWW            WWWWW            WWWWW            WWWW            WWWW      ", _
                              "    WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW        WWWWWWWW         WWWWWWW            WWWW            WWWW            WWWW            WWWW           WWWWW          WWWWW           WWWW            WWWW      ", _
                              "      WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW      ", _
                              "      WWWW            WWWW            WWWW            WWWW            WWWWW            WWWWW            BBBB            BBBB           WWWWW          WWWWW           WWWW            WWWW            WWWW            WWWW            WWWW            WWWW      ", _
                              "      WWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWWW            WWWWW            WWWW            WWWW           WWWWW          WWWWW           WWWW            WWWW            WWWW            WWWW      ", _
                              "      WWWW            WWWW            WWWW            WWWW            WWWWW            WWWWW            BBBB            BBBB            WWWW            WWWW           WWWWW          WWWWW           WWWW            WWWW            WWWW            WWWW      ", _
                              "      WWWW            WWWW            WWWW            WWWW           WWWWW           WWWW            WWWW            WWWW            WWWW            WWWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW      ", _
                              "      WWWW            WWWW            WWWW            WWWW           WWWWW           WWWW            BBBB            BBBB            WWWW            WWWWW            WWWW            WWWW            WWWW            WWWW            WWWW            WWWW      ", _
                              "      WWWW            WWWW            WWWW            WWWW           WWWWWW         WWWWWWWW        WWWWWWWW        WWWWWWWWW       WWWWWWWWW       WWWWWWWWW       WWWWWWWW         WWWWWW           WWWW            WWWW            WWWW            WWWW      ", _
                              "      WWWW            WWWW           WWWWW          WWWWW           WWWWWW          WWWWWWWWW       WWWWWWWWW       WWWWWWWWW       WWWWWWWWW       WWWWWWWWW        WWWWWWWW          WWWWW           WWWW           WWWWW           WWWW            WWWW      ", _
                              "                                                                                                WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW                                                                                                ", _
                              "                                                                                                WWWWWWWBBWWWWWWWWWWWWWWBBWWWWWWWWWWWWWWBBWWWWWWWWWWWWWWBBWWWWWWW                                                                                                ", _
                              "                                                                                                WWWWWWWW    WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW       WWWWWW                                                                                   ", _
                              "                                                                                                WWWWWWWW    WWWWWWWWWWWWWBBWWWWWWWWWWWWWWBBWWWWWWWWWWWWWWBBWWWWW       WWBBWW                                                                                   ", _
                              "                                                                   WWWWWW         WWWWWWWWWW    WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW    WWWWWWWWWWW        WWWWW                                                                                                ", _
                              "                                                                   WWBBWW         WWWBBWWWWW    WWWWWBBWWWWWWWWWWWWWWBBWWWWWWWWWWWWW    WWWWWWWWWWW        WWWWW                                                                                                ", _
                              "                                                                    WWWWWWW         WWWWWWWW    WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW     WWWWWWW          WWWW                                                                      ", _
                              "                                                                    WWWWWWW       WWWWWWWWWW    WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW WWWWWWWWWWWW     WWWWWWWW         WWWWWW          WWWWWW                                                    ", _
                              "                                                                                   WWWWWWWWW    WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW       WWWWW                                                                                                ", _
                              "                                                                                   WWBBWWWWWW   WWWWWBBWWWWWWWWWWWWWWBBWWWWWWWWWWWWWWBBWWWWWWWWWWWWW       WWWWW                                                                                                ", _
                              "                                                                                                WWWWWWWW   WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW       WWWWW                                                                                    ", _
                              "                                                                                                WWWBBWWW   WWWWWWWWBBWWWWWWWWWWWWWWBBWWWWWWWWWWWWWWBBWWWWWWWWWWW       WWWWW                                                                                    ", _
                              "                                                                                  WWWW          WWWWWWWW     WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW  WWWWWWWWWWW       WWWWWWW                                                                                  ", _
                              "                                                                                  WWWW          WWWWWWW      WWWWWWWWWWW  WWWWWWWWWWWWWWBBWWWWWWWWW  WWWBBWWWWWW      WWBBWWWW         WBBW                                                                     ", _
                              "                                    WWWWWWWW        WWWWWWWW        WWWWWWWWW      WWWWWWWWWWW  WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW WWWWWWWWWWWWWW   WWW   WWWWWWW                                                                                      ", _
                              "                                                                   WWWWWWW        WWWWWWWWWW    WWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWWW  WWWWWWWWWW       WWWWWWWW                                                                     ", _
                              "      WWWW            WWWW            WWWW            WWWW            WWWWW           WWWWWW          WWWWWWWWWW       WWWWWWWWW        WWWWWWWW         WWWWWWW                                                                                                ", _
                              "      WWWW            WWWW            WWWW            WWWW            WWWWB           WWWBBB          WWBBBWWWWW       BBBWWWWWW        BWWWWWWW         WWWWWWW                                                                                                ", _
                              "      WWWW           WWWWW           WWWW           WWWWW           WWWW            WWWWW           WWWWWWWWWWWW    WWWWWWWWWWWW     WWWWWWWWWWW      WWWWWWWWWW                                                                                                ", _
                              "      WWWW           WWWWW           WWWW           WWWWW           WWWW            WWWWB           WWWBBB   WWW    WWBBBWWWWWWW     BBBWWWWWWWW      BWWWWWWWWW       WWWWWWW                                                                                  ", _
                              "      WWWW            WWWW            WWWWW           WWWWWW          WWWWWWW          WWWWWWW          WWWWWWWW         WWWWWWW          WWWWWW           WWWWW                                                                                                ", _
                              "      WWWW            WWWW            WWWWW           WWWWWW          WWWWWWB          WWWWBBB          WWBBBWWW         BBBWWWW          BWWWWW           WWWWW                                                                                                ", _
                              "      WWWW            WWWW            WWWW            WWWW           WWWWWW         WWWWWWWW        WWWWWWWWWWWW    WWWWWWWWWWWW    WWWWWWWWWWWW    WWWWWWWWWWWW     WWWWWWW         WWWWWW           WWW                                                       ", _
                              "      WWWW           WWWWW           WWWW           WWWWWW          WWWWWWW         WWWWWWWW        WWWWWWWWWWWW    WWWWWWWWWWWW    WWWWWWWWWWWW    WWWWWWWWWWWW    WWWWWWWWWW       WWWWWWWW                                                                   ", _
                              "                                                                                 WWWWWWWW       WWWWWWWWWW      WWWWWWWWWWW     WWWWWWWWWWWW    WW    WWWWWW           WWWWW            WWWW           WWWWW          WWWWW           WWWW            WWWW      ", _
                              "                                                                                 WWWWWWWW       WWWWWWWWWB      WWWWWWWWBBB     WWWWWWWBBBWW    WW    BBBWWW           BWWWW            WWWW           WWWWW          WWWWW           WWWW            WWWW      ", _
                              "                                                                                                WWWWW           WWWWWW          WWWWWWW         WWWWWWWW          WWWWWWW          WWWWWWW          WWWWWW           WWWWW            WWWW            WWWW      ", _
                              "                                                                                                WWWWW           WWWWWB          WWWWBBB         WWWBBBWW          BBBWWWW          BWWWWWW          WWWWWW           WWWWW            WWWW            WWWW      ", _
                              "                                                                  WWWWWWW        WWWWWWWWW      WWWWWWWWWWW     WWWWWWWWWWWW    WWW   WWWWWW    WW     WWWWW            WWWW            WWWW            WWWW           WWWWW          WWWWW           WWWW      ", _
                              "                                                                  WWWWWWW        WWWWWWWWB      WWWWWWWWBBB     WWWWWWWBBBWW    WWW   BBBWWW    WW     BWWWW            WWWW            WWWW            WWWW           WWWWW          WWWWW           WWWW      ", _
                              "                                                      WWWWWW         WWWWWWWW    WWWWWWWWWWWW   WWWWWWWWWWWWW   WWWWWWWWWWWWW   WWWWWWWWWWWWW   WW   WWWWWWWW         WWWWWWW          WWWWWW          WWWWW          WWWWW           WWWW            WWWW      ", _
                              "                                                                    WWWWWW         WWWWWWWW     WWWWWWWWWWW     WWWWWWWWWWW     WWWWWWWWWWW     WWWWWWWWWWW       WWWWWWWWW        WWWWWWW          WWWWWW           WWWWW            WWWW            WWWW      ", _
                              "      WWWW            WWWW            WWWW           WWWWW          WWWWWW         WWWWWWW      WWWWWWWWW       WWWWWWWW        WWWWWWW         WWWWWW                                                                                                          ", _
                              "      WWWW            WWWW            WWWW           WWWWW          BWWWWW         BBBWWWW      WWWWBBBWW       WWWWWBBB        WWWWWWB         WWWWWW                                                                                                          ", _
                              "      WWWW            WWWW            WWWWW            WWWW           WWWWW          WWWWWW     WWWWWWWWWWW     WWWWWWWWWW      WWWWWWWWW       WWWWWWWW                                                                                                        ", _
                              "      WWWW            WWWW            WWWWW            WWWW           BWWWW          BBBWWW     WWWWWWBBBWW     WWWWWWWBBB      WWWWWWWWB       WWWWWWWW                                                                                                        ", _
                              "      WWWW            WWWW            WWWW            WWWW           WWWWW          WWWWWW      WWWWWWWWWW      WWWWWWWWW       WWWWWWWW        WWWWWWW                                                                                                         ", _
                              "      WWWW            WWWW            WWWW            WWWW           BWWWW          BBBWWW      WWWWWBBBWW      WWWWWWBBB       WWWWWWWB        WWWWWWW                                                                                                         ", _
                              "      WWWW            WWWW            WWWW           WWWWWW         WWWWWWWW       WWWWWWWWW    WWWWWWWWWWWW    WWWWWWWWWWWW    WWWWWWWWWWW     WWWWWWWWWWW        WWWWWWW          WWWW                                                                        ", _
                              "      WWWW            WWWW            WWWWW            WWWWWW         WWWWWWW        WWWWWWWW   WWWWWWWWWWWWW   WWWWWWWWWWWWW   WWWWWWWWWWWWW   WWWWWWWWWWWWW        WWWWWWW                                                                                    ", _
                              "                                                                                                           WWWWW          WWWWWW         WWWWWWW        WWWWWWWW       WWWWWWW        WWWWWWW         WWWWWW          WWWWW           WWWW            WWWW      ", _
                              "                                                                                                           WWWWW          WWWWWW         BWWWWWW        BBBWWWWW       WWBBBWW        WWWWBBB         WWWWWB          WWWWW           WWWW            WWWW      ", _
                              "                                                                                                         WWWWWWW        WWWWWWWW       WWWWWWWWW      WWWWWWWWWW      WWWWWW          WWWWW           WWWW            WWWW            WWWW            WWWW      ", _
                              "                                                                                                         WWWWWWW        BWWWWWWW       BBBWWWWWW      WWBBBWWWWW      WWWBBB          WWWWB           WWWW            WWWW            WWWW            WWWW      ", _
                              "                                                                                         WWWWW          WWWWWWWW       WWWWWWWWW      WWWWWWWWWW      WWWWWW WWW      WWWWW           WWWW            WWWW            WWWW            WWWW            WWWW      ", _
                              "                                                                                         WWWWW          BWWWWWWW       BBBWWWWWW      WWBBBWWWWW      WWWBBB WWW      WWWWB           WWWW            WWWW            WWWW            WWWW            WWWW      ", _
                              "                                                                                       WWWWWWW        WWWWWWWWWW     WWWWWWWWWWW    WWWWWWWWWWWW    WWWWWWWWWWWW    WWWWWWWWWW      WWWWWWWWW        WWWWWWW          WWWWW           WWWW            WWWW      ", _
                              "                                                                      WWWWWW        WWWWWWWWWW      WWWWWWWWWWWW    WWWWWWWWWWWW    WWWWWWWWWWWW     WWWWWWWWWWW     WWWWWWW         WWWWWW           WWWW            WWWW            WWWW            WWWW      "}

    ''' <summary>
    ''' Turns a save byte into text: getString uses the byte value as the index into this list, so
    ''' byte 1 gives "A" and byte 27 gives "a".
    ''' </summary>
    Dim chars() As String = {"?", "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z", "a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", "q", "r", "s", "t", "u", "v", "w", "x", "y", "z", "(0)", "1", "2", "3", "4", "5", "6", "7", "8", "9", "(c00)", "(c02)", "Æ", "(c03)", "(c04)", "æ", "(c05)", "", "À", "Á", "Â", "(c06)", "Ä", "(c07)", "(c08)", "Ç", "È", "É", "Ê", "Ë", "Ì", "Í", "Î", "Ï", "(c09)", "Ñ", "Ò", "Ó", "Ô", "(c10)", "Ö", "(c11)", "Ù", "Ú", "Û", "Ü", "(c12)", "(c13)", "ß", "à", "á", "â", "(c14)", "ä", "(c15)", "(c16)", "ç", "è", "é", "ê", "ë", "ì", "í", "î", "ï", "(c17)", "ñ", "ò", "ó", "ô", "(c18)", "ö", "(c19)", "ù", "ú", "û", "ü", "(c20)", "(c21)", "(c22)", " ", vbNewLine, "!", "(c23)", "(c24)", "(c25)", "(c26)", "&", "(c27)", "(", ")", "(c28)", "+", ",", "-", ".", "/", ":", ";", "<", "=", ">", "?", "@", "[", "(c29)", "]", "(c30)", "_", "(c31)", "(c32)", "(c33)", "(c34)", "~", "€", "(c35)", "(c36)", "(c37)", "(c38)", "(c39)", "(c40)", "(c41)", "(c42)", "(c43)", "'", "(c44)", Chr(34), "(c45)", "(c46)", "(c47)", "(quotes2)", "(c48)", "(c49)", "(c50)", "¡", "¢", "£", "(c51)", "(c52)", "(c53)", "(c54)", "(c55)", "(c56)", "(c57)", "(c58)", "(c59)", "(c60)", "(c61)", "(c62)", "(c63)", "(c64)", "(c65)", "(c66)", "(c67)", "(c68)", "(c69)", "·", "(c70)", "(c71)", "(c72)", "(c73)", "(c74)", "(i9)", "(j10)", "¿", "×", "÷", "(drop)", "(star)", "(heart)", "(music)", "(i18)", "(i19)", "(j20)", "(j21)", "(j22)", "(j23)", "(j24)", "(i25)", "(j9)", "(k10)", "(k11)", "(k12)", "(k13)", "(k14)", "(k15)", "(k16)", "j(17)", "(j18)", "(j19)", "(k20)", "(21)", "(k22)", "(k23)", "k(24)", "(j25)", "(k9)", "(l10)", "(l11)", "(l12)", "(l13)", "(l14)", "(l15)"}
    ''' <summary>
    ''' RGB colour table for pattern palettes, read by pattern_Paint as runs of 15 colours × 3
    ''' bytes, that is 45 bytes for each palette.
    ''' </summary>
    Dim paletasPatterns() As Byte = {&HF8, &H0, &H0, &HF8, &H70, &H30, &HF8, &HA8, &H0, &HF8, &HF8, &H0, &HA8, &HF8, &H0, &H50, &HF8, &H0, _
                                     &H0, &HF8, &H0, &H0, &HA8, &H50, &H0, &H50, &HA8, &H0, &H0, &HF8, &H50, &H0, &HF8, &HA8, &H0, &HF8, _
                                     &HF8, &H0, &HF8, &H0, &H0, &H0, &HF8, &HF8, &HF8, &HF8, &H78, &H78, &HF8, &HB0, &H78, &HF8, &HE0, &H78, _
                                     &HF8, &HF8, &H78, &HD8, &HF8, &H78, &HA8, &HF8, &H78, &H78, &HF8, &H78, &H50, &HA8, &H80, &H50, &H80, &HA8, &H78, &H78, &HF8, _
                                     &HB0, &H78, &HF8, &HE0, &H78, &HF8, &HF8, &H78, &HF8, &H0, &H0, &H0, &HF8, &HF8, &HF8, &HA0, &H0, &H0, &HA0, &H30, &H0, _
                                     &HA0, &H70, &H0, &HA0, &HA0, &H0, &H70, &HA0, &H0, &H30, &HA0, &H0, &H0, &HA0, &H0, &H0, &H50, &H20, &H0, &H20, &H50, _
                                     &H0, &H0, &HA0, &H30, &H0, &HA0, &H70, &H0, &HA0, &HA0, &H0, &HA0, &H0, &H0, &H0, &HF8, &HF8, &HF8, &H0, &H98, &H0, _
                                     &H58, &HC8, &H68, &HB0, &HF8, &HD8, &H0, &H98, &H68, &H50, &HC8, &HA0, &HA8, &HF8, &HD0, &H0, &H50, &HA8, &H28, &H80, _
                                     &HD0, &H58, &HA8, &HF8, &H0, &H0, &HF8, &H48, &H68, &HF8, &H30, &H48, &HD8, &H18, &H20, &HB0, &H0, &H0, &H88, &HF8, _
                                     &HF8, &HF8, &HA8, &H70, &H0, &HD0, &HA8, &H40, &HF8, &HD8, &H88, &HF8, &H8, &H38, &HF8, &H48, &H68, &HF8, &H90, &H98, _
                                     &HA8, &H0, &HF8, &HD0, &H60, &HF8, &HF8, &HC8, &HF8, &HF8, &HB8, &H98, &HD8, &H90, &H70, &HB8, &H60, &H48, &H98, &H38, _
                                     &H20, &H78, &H10, &H0, &HF8, &HF8, &HF8, &HF8, &H0, &H0, &HF8, &H50, &H0, &HF8, &HB0, &H58, &HF8, &HE8, &HA8, &H78, &H10, _
                                     &H0, &HA0, &H48, &H30, &HD0, &H80, &H68, &HF8, &HB8, &H98, &H58, &HA8, &HF8, &H80, &HC0, &HF8, &HA8, &HE0, &HF8, &HD0, _
                                     &HF8, &HF8, &H68, &H68, &H68, &H0, &H0, &H0, &HF8, &HF8, &HF8, &H0, &HF8, &H0, &H40, &HF8, &H40, &H88, _
                                     &HF8, &H88, &HD0, &HF8, &HD0, &H0, &H0, &HF8, &H40, &H40, &HF8, &H88, &H88, &HF8, &HD0, &HD0, &HF8, &HF8, _
                                     &H0, &H0, &HF8, &H40, &H40, &HF8, &H88, &H88, &HF8, &HD0, &HD0, &H68, &H68, &H68, &H0, &H0, &H0, &HF8, _
                                     &HF8, &HF8, &H0, &H30, &H0, &H40, &H60, &H40, &H80, &H98, &H80, &HC0, &HD0, &HC0, &H78, &H10, &H0, &HA0, _
                                     &H48, &H28, &HD0, &H88, &H58, &HF8, &HC0, &H88, &HD0, &HB0, &H0, &HE0, &HC8, &H38, &HF0, &HD8, &H78, &HF8, _
                                     &HF0, &HB8, &H68, &H68, &H68, &H0, &H0, &H0, &HF8, &HF8, &HF8, &H0, &H0, &HF8, &HF8, &H0, &H0, &HF8, _
                                     &HF8, &H0, &H40, &H40, &HF8, &HF8, &H40, &H40, &HF8, &HF8, &H40, &H88, &H88, &HF8, &HF8, &H88, &H88, &HF8, _
                                     &HF8, &H88, &HD0, &HD0, &HF8, &HF8, &HD0, &HD0, &HF8, &HF8, &HD0, &H68, &H68, &H68, &H0, &H0, &H0, &HF8, _
                                     &HF8, &HF8, &H0, &HF8, &H0, &H0, &H0, &HF8, &HF8, &H0, &HF8, &H40, &HF8, &H40, &H40, &H40, &HF8, &HF8, _
                                     &H40, &HF8, &H88, &HF8, &H88, &H88, &H88, &HF8, &HF8, &H88, &HF8, &HD0, &HF8, &HD0, &HD0, &HD0, &HF8, &HF8, _
                                     &HD0, &HF8, &H68, &H68, &H68, &H0, &H0, &H0, &HF8, &HF8, &HF8, &HF8, &H0, &H0, &HF8, &H78, &H0, &HF8, _
                                     &HF8, &H0, &H80, &HF8, &H0, &H0, &HF8, &H0, &H0, &H80, &H78, &H0, &H0, &HF8, &H78, &H0, &HF8, &HF8, _
                                     &H90, &HF8, &HD0, &HB0, &H0, &HB8, &H10, &H0, &H58, &H10, &H0, &H68, &H68, &H68, &H0, &H0, &H0, &HF8, _
                                     &HF8, &HF8, &H10, &H90, &H60, &H8, &H78, &H50, &H10, &H88, &H38, &H30, &H98, &H30, &HC8, &HA0, &H48, &HC8, _
                                     &H90, &H38, &HB8, &H88, &H48, &HD0, &H88, &H30, &HA8, &H70, &H48, &H88, &H58, &H30, &H68, &H40, &H28, &H80, _
                                     &HE8, &HF8, &H30, &HC8, &HE8, &H0, &HA0, &HC0, &HF8, &HF8, &HF8, &HD0, &HD8, &HE0, &HB0, &HC8, &HD8, &HE0, _
                                     &HE8, &HE8, &HF0, &HF0, &HF0, &H80, &H70, &H78, &H90, &H88, &H68, &H80, &H78, &H60, &H98, &H80, &H58, &H70, _
                                     &H98, &HB0, &HF8, &H28, &H28, &HF8, &HF8, &H0, &H90, &H20, &HF8, &H0, &H98, &HB8, &H0, &H0, &H0, &HF8, _
                                     &HF8, &HF8, &HF8, &HF8, &HF8, &HF0, &HE8, &HE8, &HE0, &HD8, &HD8, &HD0, &HC8, &HC8, &HC0, &HB0, &HB0, &HA0, _
                                     &HA0, &HA0, &HB0, &H90, &H90, &H98, &H80, &H80, &H88, &H68, &H68, &H78, &H58, &H58, &H68, &H48, &H48, &H58, _
                                     &H30, &H30, &H48, &H20, &H20, &H40, &H10, &H10, &H30, &H0, &H0, &HF8, &HF8, &HF8, &HE8, &HE8, &HE8, &HD8, _
                                     &HD8, &HD8, &HC8, &HC8, &HC8, &HB0, &HB0, &HB0, &HA0, &HA0, &HA0, &H90, &H90, &H90, &H80, &H80, &H80, &H68, _
                                     &H68, &H68, &H58, &H58, &H58, &H48, &H48, &H48, &H30, &H30, &H30, &H20, &H20, &H20, &H10, &H10, &H10, &H0, _
                                     &H0, &H0, &HF8, &H88, &H78, &HF8, &H0, &H0, &HF8, &H78, &H0, &HF8, &HF8, &H0, &H0, &H80, &H0, &H0, _
                                     &HF8, &H0, &H0, &H0, &HF8, &H0, &H98, &HF8, &HF8, &H0, &HF8, &HF8, &H68, &HF8, &H98, &H0, &H0, &HF8, _
                                     &H90, &H0, &HF8, &HB8, &H90, &H0, &H0, &H0, &HF8, &HF8, &HF8}
    ''' <summary>
    ''' Four player slots, 0 to 3; the declared bound gives a fifth entry that no loop reaches.
    ''' </summary>
    Dim Players(4) As player

    Public Sub New()
        InitializeComponent()
        ' LoadMap_Click has no Handles clause, so the button is connected to it here, after
        ' InitializeComponent has created the control.
        AddHandler LoadFlowerMap.Click, AddressOf LoadMap_Click
    End Sub

    ''' <summary>
    ''' Shows an open dialog and returns the chosen path. FileName is cleared first, so a cancelled
    ''' dialog returns an empty string, which the callers treat as "do nothing".
    ''' </summary>
    Private Function abrirArchivo(ByVal filter As String) As String
        Dim openFileDialog1 As OpenFileDialog = New OpenFileDialog()
        openFileDialog1.FileName = ""
        openFileDialog1.Filter = filter
        openFileDialog1.ShowDialog()

        Return openFileDialog1.FileName
    End Function

    ''' <summary>
    ''' Shows a save dialog and writes the first size bytes of array to the chosen file. It returns
    ''' False when the dialog is cancelled and True after writing.
    ''' </summary>
    Private Function guardarArchivo(ByVal filter As String, ByVal array() As Byte, ByVal size As Integer) As Boolean
        Dim fic2 As IO.FileStream
        Dim saveFileDialog1 As SaveFileDialog = New SaveFileDialog()

        saveFileDialog1.FileName = ""
        saveFileDialog1.Filter = filter
        saveFileDialog1.ShowDialog()

        ' Cancelling leaves FileName empty, because it was cleared above, so nothing is written.
        If saveFileDialog1.FileName.Equals("") Then
            Return False
        End If

        ' FileMode.Create truncates an existing file, so the output holds exactly size bytes.
        fic2 = New IO.FileStream(saveFileDialog1.FileName, IO.FileMode.Create)
        fic2.Write(array, 0, size)
        fic2.Close()

        Return True

    End Function

    ''' <summary>
    ''' Runs at form load and sets up everything the other handlers need. It loads optional names,
    ''' asks for the save and checks its size, then fills Players and the combos. Next it builds the
    ''' tile index, rewrites some tile words, and selects the first pattern. Cancelling the dialog
    ''' or choosing a file of the wrong size ends the program.
    ''' </summary>
    Private Sub accionesIniciales(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Dim file As System.IO.FileInfo
        Dim fic As System.IO.FileStream

        If My.Computer.FileSystem.FileExists(Application.StartupPath() & "\animals.txt") Then
            Dim reader As New System.IO.StreamReader(Application.StartupPath() & "\animals.txt", System.Text.Encoding.UTF7)

            Dim str As String = ""
            Dim cont As Integer = 0
            Do
                str = reader.ReadLine
                If Not str Is Nothing Then
                    ' cont advances on every pass, including the final one that reads Nothing, but
                    ' it is only used while str holds a line.
                    AnimalNames(cont) = str
                End If
                cont = cont + 1
            Loop Until str Is Nothing
            reader.Close()

        End If

        ' An empty return means the dialog was cancelled, and End stops the program because there
        ' is no save to edit.
        archivo = abrirArchivo("Clean SAV files (*.sav)|*.sav|G6/Lite save files (*.0)|*.0")
        If archivo.Equals("") Then
            End
        End If

        file = New IO.FileInfo(archivo)
        fic = file.OpenRead

        ' Only 256 KiB and 512 KiB files are accepted. For 512 KiB, grande remembers that the file
        ' must be padded back out on save.
        If fic.Length = 512 * 1024 Then
            grande = True
        ElseIf fic.Length <> 256 * 1024 And fic.Length <> 512 * 1024 Then
            MessageBox.Show("Incorrect file.")
            End
        End If

        ' Reads only the first 256 KiB even for a 512 KiB file, because TheSave is that size.
        fic.Read(TheSave, 0, 256 * 1024)
        fic.Close()

        For numPlayer As Integer = 0 To 3
            ' Each player block is 8844 bytes starting at offset 12, so player 1 starts at 8856.
            ' The pattern code later also indexes from this base.
            Dim addrPlayer As Integer = 12 + numPlayer * 8844

            ' An empty name, meaning a zero first byte, marks an unused slot. Its looks are
            ' zeroed, and ComboPlayer_SelectedIndexChanged disables the look controls for it.
            If getString(addrPlayer + 8834, 8).Equals("") Then
                Players(numPlayer).name = ""
                Players(numPlayer).hairStyle = 0
                Players(numPlayer).face = 0
                Players(numPlayer).tan = 0
                Players(numPlayer).hairColor = 0
            Else
                ' Replacing Items(numPlayer) needs the combo to already hold an entry at that
                ' index; only named slots are replaced.
                ComboPlayer.Items(numPlayer) = getString(addrPlayer + 8834, 8)
                Players(numPlayer).name = ComboPlayer.Items(numPlayer)
                ' Byte 8764 holds face in its low nibble and hair style in its high nibble. For
                ' example, 0x35 gives face 5 and hairStyle 3, and SaveSAV_Click rebuilds it as 3 *
                ' 16 + 5.
                Players(numPlayer).face = TheSave(addrPlayer + 8764) Mod 16
                Players(numPlayer).hairStyle = Int(TheSave(addrPlayer + 8764) / 16)
                ' Byte 8765 gives hairColor from its low 3 bits (the Mod 16 then Mod 8 keeps bits
                ' 0 to 2) and tan from its high nibble. Bit 3 is dropped here, and SaveSAV_Click
                ' writes tan * 16 + hairColor, so that bit is saved as 0.
                Players(numPlayer).hairColor = (TheSave(addrPlayer + 8765) Mod 16) Mod 8
                Players(numPlayer).tan = Int(TheSave(addrPlayer + 8765) / 16)
            End If

        Next

        ' Setting the index raises ComboPlayer_SelectedIndexChanged, which reads Players and fills
        ' ComboPatterns. That is why Players must be filled before this line.
        ComboPlayer.SelectedIndex = 0

        For neighbor As Integer = 0 To 7
            If ExisteVecino(neighbor) Then
                ' The byte at 37012 + 1792 * neighbor + 115 indexes AnimalNames; ExisteVecino
                ' treats 0xFF at that same byte as an empty slot.
                ComboNeighbor.Items(neighbor) = AnimalNames(TheSave(37012 + 1792 * neighbor + 115))
            End If
        Next neighbor

        ComboNeighbor.SelectedIndex = 0

        ' title
        Me.Text = Me.Text & " - " & getString(4, 8)

        ' Builds mapaPunteros from the acre grid; mapa_Paint and the click handlers depend on it,
        ' so it must run before the map is drawn.
        cargarPunteros()

        Dim agua, piedra, arena As Integer
        agua = 0
        piedra = 0
        arena = 0
        ' Visits every tile word of the 4096-tile area: the low byte at i and the high byte at i +
        ' 1, from 50004 up to byte 58195.
        For i As Integer = 50004 To 58194 Step 2
            ' Words with high byte 0 and low byte 29 to 36, except 32, become the empty tile
            ' 0xFFF1.
            If (TheSave(i + 1) = 0 And (TheSave(i) >= 29 And TheSave(i) <= 36)) And TheSave(i) <> 32 Then
                TheSave(i + 1) = &HFF
                TheSave(i) = &HF1
                agua = agua + 1
            End If

            ' Words with high byte 0 and low byte 110 to 136 move up by 28. For example, 0x0070
            ' (112) becomes 0x008C (140), which mapa_Paint draws in the 138 to 165 colour.
            If TheSave(i + 1) = 0 And (TheSave(i) >= 110 And TheSave(i) <= 136) Then
                TheSave(i) = TheSave(i) + 28
                piedra = piedra + 1
            End If

            ' Words with high byte 21 and low byte 74 to 83 move down by 25. For example, 80
            ' becomes 55, and the high byte stays 21.
            If TheSave(i + 1) = 21 And (TheSave(i) >= 74 And TheSave(i) <= 83) Then
                TheSave(i) = TheSave(i) - 25
                arena = arena + 1
            End If

        Next

        ' Redraws the map from the rewritten tile words now that mapaPunteros is filled.
        mapa.Refresh()

        ' Selecting a pattern raises ComboPatterns_SelectedIndexChanged, which redraws the pattern
        ' preview.
        Me.ComboPatterns.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Takes each tile's address and acre background from the acre grid, at start and after a map
    ''' is loaded.
    ''' </summary>
    Private Sub cargarPunteros()
        ' Counts tiles in save order. It is not reset per acre, so acre (0,0) gets tiles 0 to 255,
        ' acre (1,0) gets 256 to 511, and so on.
        Dim addr As Integer = 0

        For acreY As Integer = 0 To 3
            For acreX As Integer = 0 To 3
                ' The acre grid is 6x6 bytes at 49968. Only the inner 4x4 is read, so acre (0,0)
                ' uses byte 49975 = 49968 + 1 * 6 + 1, and acre (3,3) uses 49968 + 4 * 6 + 4.
                Dim currAcre As String = Acres(TheSave(49968 + (acreY + 1) * 6 + (acreX + 1)))
                For blockY As Integer = 0 To 15
                    For blockX As Integer = 0 To 15
                        ' Tiles are 2 bytes each, and an acre's 256 tiles are contiguous. Map cell
                        ' (16, 0), the first tile of acre (1,0), is tile 256 at offset 50004 + 512
                        ' = 50516.
                        mapaPunteros(acreX * 16 + blockX, acreY * 16 + blockY).address = 50004 + (addr * 2)
                        ' The layout string is read row by row, so block (blockX 3, blockY 2)
                        ' takes character 35.
                        mapaPunteros(acreX * 16 + blockX, acreY * 16 + blockY).background = currAcre((blockY * 16) + blockX)
                        addr = addr + 1
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws 64x64 cells of 7x7 pixels (448x448 in all). Each cell gets a background from its acre
    ''' layout character, then a square for its tile word when that word maps to a colour.
    ''' </summary>
    Private Sub mapa_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles mapa.Paint
        Dim Graphic As Graphics = e.Graphics
        Dim x As Integer
        Dim y As Integer

        ' The light grey fill is what space characters in the layout leave showing.
        Graphic.FillRectangle(New SolidBrush(Color.FromArgb(&HEF, &HEF, &HEF)), New Rectangle(0, 0, 448, 448))

        For x = 0 To 63
            For y = 0 To 63
                Dim bg As Char = mapaPunteros(x, y).background
                ' The brush starts white, so a layout character outside W, S, P, B and H paints
                ' the cell white.
                If bg <> " " Then
                    Dim temp As SolidBrush = New SolidBrush(Color.White)
                    If bg = "W" Then
                        temp.Color = Color.FromArgb(&H29, &H29, 131)
                    ElseIf bg = "S" Then
                        temp.Color = Color.FromArgb(&H31, &H31, &HD1)
                    ElseIf bg = "P" Then
                        temp.Color = Color.FromArgb(&H98, &H98, &H98)
                    ElseIf bg = "B" Then
                        temp.Color = Color.FromArgb(139, 105, 63)
                    ElseIf bg = "H" Then
                        temp.Color = Color.FromArgb(&H80, &H50, &H50)
                    End If

                    Graphic.FillRectangle(temp, New Rectangle(x * 7, y * 7, 7, 7))
                    temp.Dispose()
                End If


                ' The tile word is little-endian: b1 is the high byte at address + 1 and b2 is the
                ' low byte at address.
                Dim b1 As Integer = TheSave(mapaPunteros(x, y).address + 1)
                Dim b2 As Integer = TheSave(mapaPunteros(x, y).address)
                ' This local grande is unrelated to the field of the same name; it adds one pixel
                ' so those tile kinds fill the whole 7x7 cell.
                Dim grande As Integer = 0
                Dim colorm As SolidBrush = New SolidBrush(Color.FromArgb(255, 255, 255))

                ' The empty tile 0xFFF1 gets no square, because colorm stays white.
                If b1 = &HFF And b2 = &HF1 Then
                ElseIf b1 = &H0 Then
                    If (b2 >= 0 And b2 <= 28) Then
                        colorm.Color = Color.FromArgb(&HFF, &H6E, &HC7)
                    ElseIf b2 = 32 Then
                        colorm.Color = Color.FromArgb(0, &H80, 0)
                    ElseIf b2 >= 37 And b2 <= 109 Or b2 >= 199 And b2 <= 211 Then
                        colorm.Color = Color.FromArgb(0, 255, 0)
                    ElseIf b2 >= 138 And b2 <= 165 Then
                        colorm.Color = Color.FromArgb(220, 76, 164)
                    ElseIf b2 >= 167 And b2 <= 198 Then
                        colorm.Color = Color.FromArgb(0, 255, 255)
                    ElseIf b2 >= 227 And b2 <= 251 Then
                        colorm.Color = Color.FromArgb(0, 0, 0)
                    End If
                ElseIf b1 = &HF0 And b2 = &H30 Then
                    colorm.Color = Color.FromArgb(&HC0, &H50, &H50)
                    grande = 1
                ElseIf b1 = &H50 Then
                    colorm.Color = Color.FromArgb(&H80, &H50, &H50)
                    grande = 1
                Else
                    colorm.Color = Color.FromArgb(255, 255, 0)
                End If

                ' White is the "draw nothing" marker, so no tile word is ever shown as a white
                ' square.
                If Not colorm.Color.Equals(Color.FromArgb(255, 255, 255)) Then
                    Graphic.FillRectangle(colorm, New Rectangle(x * 7, y * 7, 6 + grande, 6 + grande))
                End If
                colorm.Dispose()

            Next

        Next

    End Sub

    ''' <summary>
    ''' Left click toggles a pattern on the tile under the cursor: a pattern tile becomes empty, and
    ''' an empty tile gets the selected pattern. Right click on a pattern tile selects its player
    ''' and pattern in the combos.
    ''' </summary>
    Private Sub mapa_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mapa.MouseClick
        Dim pos As Point
        ' Int floors the division, so pixel 0..6 is tile 0.
        pos = New Point(Int(e.X / 7), Int(e.Y / 7))

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Pattern tiles have high byte 0 and low byte 0xA7 + player * 8 + pattern, so res is 0
            ' to 31 for the 4 players × 8 patterns.
            Dim res As Integer = (TheSave(mapaPunteros(pos.X, pos.Y).address) - &HA7)
            ' A pattern tile turns into the empty word 0xFFF1. Other tile kinds are left alone.
            If TheSave(mapaPunteros(pos.X, pos.Y).address + 1) = 0 And res >= 0 And res < 32 Then
                TheSave(mapaPunteros(pos.X, pos.Y).address + 1) = &HFF
                TheSave(mapaPunteros(pos.X, pos.Y).address) = &HF1
                mapa.Refresh()
            ElseIf TheSave(mapaPunteros(pos.X, pos.Y).address + 1) = &HFF And TheSave(mapaPunteros(pos.X, pos.Y).address) = &HF1 Then
                TheSave(mapaPunteros(pos.X, pos.Y).address + 1) = &H0
                ' Encodes the selection: player 2, pattern 3 gives 16 + 3 + 0xA7 = 0xBA.
                TheSave(mapaPunteros(pos.X, pos.Y).address) = ComboPlayer.SelectedIndex * 8 + ComboPatterns.SelectedIndex + &HA7
                mapa.Refresh()
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ' Same decoding as the left click, with no write to the save.
            Dim res As Integer = (TheSave(mapaPunteros(pos.X, pos.Y).address) - &HA7)
            If TheSave(mapaPunteros(pos.X, pos.Y).address + 1) = 0 And res >= 0 And res < 32 Then
                ' Reverses the encoding: low byte 0xBA gives res 19, which is player 2 (19 \ 8)
                ' and pattern 3 (19 Mod 8).
                ComboPlayer.SelectedIndex = Int(res / 8)
                ComboPatterns.SelectedIndex = res Mod 8
            End If
        End If

    End Sub

    ''' <summary>
    ''' Packs Players into the save, mirrors and checksums the data, writes the buffer over the
    ''' opened file, then exits.
    ''' </summary>
    Private Sub SaveSAV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveSAV.Click
        Dim fic2 As IO.FileStream

        For i As Integer = 0 To 3
            Dim addrPlayer As Integer = 12 + i * 8844

            ' Packs the looks back into the two bytes read at load: hair style in the high nibble
            ' and face in the low one, then tan and hair colour the same way.
            TheSave(addrPlayer + 8764) = Players(i).hairStyle * 16 + Players(i).face
            TheSave(addrPlayer + 8765) = Players(i).tan * 16 + Players(i).hairColor

        Next i

        ' Copies bytes 0 to 90079 to 90080 to 180159. Players are packed first so that both copies
        ' carry the edited looks.
        For i As Integer = 0 To 90079
            TheSave(90080 + i) = TheSave(i)
        Next i

        ' Each 90080-byte copy gets its own checksum word, at 90076 and at 180156, so that its
        ' words sum to zero modulo 65536.
        CalcChecksum(0, 90080, True)
        CalcChecksum(90080, 90080, True)

        ' FileMode.Create truncates the original file before the 256 KiB buffer is written.
        fic2 = New IO.FileStream(archivo, IO.FileMode.Create)
        fic2.Write(TheSave, 0, 1024 * 512 / 2)

        ' A file that was 512 KiB when loaded gets 256 KiB of zeros appended, so it keeps its
        ' size.
        If grande Then
            Dim ceros(1024 * 512 / 2 - 1) As Byte
            fic2.Write(ceros, 0, 1024 * 512 / 2)
        End If

        fic2.Close()

        ' The form closes after saving; there is no further editing of the written buffer.
        Application.Exit()

    End Sub

    ''' <summary>
    ''' Replaces the selected player's selected pattern with the 552 bytes of a chosen file, then
    ''' refreshes the combo name and preview.
    ''' </summary>
    Private Sub LoadPattern_Click(ByVal sender As Object, ByVal e As EventArgs) Handles loadpattern.Click
        Dim addrPattern As Long
        Dim archivoPattern As String
        Dim jugador As Integer
        Dim patron As Integer

        jugador = ComboPlayer.SelectedIndex
        patron = ComboPatterns.SelectedIndex

        ' Each player's 8 patterns are 552 bytes apiece from the player base. For example, player
        ' 1, pattern 2 is at 12 + 8844 + 1104 = 9960.
        addrPattern = 12 + jugador * 8844 + 552 * patron

        archivoPattern = abrirArchivo("ACWW patterns (*.acww)|*.acww")

        If Not archivoPattern.Equals("") Then
            Dim file As System.IO.FileInfo
            Dim fic As System.IO.FileStream
            file = New IO.FileInfo(archivoPattern)
            fic = file.OpenRead

            ' Only files of exactly 552 bytes are accepted, which is one pattern block.
            If fic.Length <> 552 Then
                MessageBox.Show("Incorrect file.")
                fic.Close()
                Exit Sub
            End If

            ' The buffer has 553 entries, but only 552 are read and copied.
            Dim pattern(0 To 552) As Byte
            fic.Read(pattern, 0, 552)
            fic.Close()
            For i As Integer = 0 To 551
                TheSave(addrPattern + i) = pattern(i)
            Next
            ' The pattern name is up to 16 characters at byte 534 of the block.
            Me.ComboPatterns.Items(patron) = getString(addrPattern + 534, 16)
            PicturePattern.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Writes the selected player's selected 552-byte pattern block to a file of the user's choice.
    ''' </summary>
    Private Sub savepattern_Click(ByVal sender As Object, ByVal e As EventArgs) Handles savepattern.Click
        Dim addrPattern As Long
        Dim jugador As Integer
        Dim patron As Integer

        jugador = ComboPlayer.SelectedIndex
        patron = ComboPatterns.SelectedIndex

        addrPattern = 12 + jugador * 8844 + 552 * patron

        ' The buffer has 553 entries, but guardarArchivo writes only the first 552.
        Dim pattern(0 To 552) As Byte
        For i As Integer = 0 To 551
            pattern(i) = TheSave(addrPattern + i)
        Next
        guardarArchivo("ACWW patterns (*.acww)|*.acww", pattern, 552)
    End Sub

    ''' <summary>
    ''' Exports the map as 8228 bytes: the 8192 bytes of tile words, then the 36-byte acre grid from
    ''' 49968. Words with high byte 0x10 to 0x4F are written as the empty tile.
    ''' </summary>
    Private Sub SaveMap_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveFlowerMap.Click

        Dim map(0 To 8228) As Byte

        ' i is bumped again at the end of the body, so each pass handles one 2-byte word: low byte
        ' at map(i) and high byte at map(i + 1).
        For i As Integer = 0 To 8191
            map(i) = TheSave(50004 + i)
            map(i + 1) = TheSave(50004 + i + 1)
            ' The high-byte range check blanks those words only in the exported copy; TheSave
            ' itself is not changed.
            If map(i + 1) >= &H10 And map(i + 1) <= &H4F Then
                map(i) = &HF1
                map(i + 1) = &HFF
            End If
            ' Together with the For step, this advances i by 2, so the last pass handles bytes
            ' 8190 and 8191.
            i = i + 1
        Next

        ' The 6x6 acre grid follows the tiles at offset 8192, which is the order LoadMap_Click
        ' reads back.
        For i As Integer = 0 To 35
            map(8192 + i) = TheSave(49968 + i)
        Next

        ' The array has 8229 entries, but 8228 bytes are written, matching the size LoadMap_Click
        ' requires.
        guardarArchivo("ACWW Maps (*.acwwmap)|*.acwwmap", map, 8228)
    End Sub

    ''' <summary>
    ''' Puts a map written by SaveMap_Click back into the save: the tile area, then the acre grid.
    ''' </summary>
    Private Sub LoadMap_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim archivoMapa As String

        archivoMapa = abrirArchivo("ACWW Maps (*.acwwmap)|*.acwwmap")

        If Not archivoMapa.Equals("") Then
            Dim fic As System.IO.FileStream
            fic = New IO.FileInfo(archivoMapa).OpenRead

            ' Only files of exactly 8228 bytes are accepted, the size SaveMap_Click writes.
            If fic.Length <> 8228 Then
                MessageBox.Show("Incorrect file.")
                fic.Close()
                Exit Sub
            End If

            ' The two reads consume the stream in order, so the tiles must be read before the acre
            ' grid, matching the export layout.
            fic.Read(TheSave, 50004, 8192)
            fic.Read(TheSave, 49968, 36)
            fic.Close()

            ' The acre grid may have changed, so the tile index and backgrounds are rebuilt before
            ' redrawing.
            cargarPunteros()
            mapa.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Enables Delete and Info only for an occupied neighbor slot. DeleteNeighbor_Click also calls
    ''' it directly after emptying a slot.
    ''' </summary>
    Private Sub UpdateAnimal(ByVal sender As Object, ByVal e As EventArgs) Handles ComboNeighbor.SelectedIndexChanged
        Dim neighbor As Integer
        neighbor = ComboNeighbor.SelectedIndex
        If Not ExisteVecino(neighbor) Then
            DeleteNeighbor.Enabled = False
            InfoNeighbor.Enabled = False
        Else
            DeleteNeighbor.Enabled = True
            InfoNeighbor.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' After a Yes answer, it empties one neighbor slot. It zeroes the slot's 1792-byte block,
    ''' marks the slot empty, then clears the matching tile on the map and relabels the combo entry.
    ''' </summary>
    Private Sub DeleteNeighbor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteNeighbor.Click
        Dim ans As Integer = MsgBox("Deleting a neighbor means you won't be able to restore it. Are you sure?" & vbNewLine & "The game will create a new random neighbor in 24 hours.", MsgBoxStyle.YesNo, "DELETE")
        If ans = MsgBoxResult.Yes Then
            Dim casa As Point
            Dim vecino As Integer
            vecino = ComboNeighbor.SelectedIndex

            ' Neighbor blocks are 1792 bytes from 35388, so neighbor 2 starts at 38972.
            Dim baseVecino As Long = 35388 + 1792 * vecino
            Dim plus As Long = 0
            ' Zeroes bytes 0 to 1791 of the block.
            While plus <= 1792 - 1
                TheSave(baseVecino + plus) = 0
                plus = plus + &H1
            End While
            ' This byte lies inside the block just zeroed (at offset 1739), so 0xFF must be
            ' written after the loop; otherwise ExisteVecino would still see the slot as used.
            TheSave(37012 + 1792 * vecino + 115) = &HFF

            ' Bytes 1768 and 1769 of the block are set to 0xFF after zeroing.
            TheSave(baseVecino + 536 + 1232) = &HFF
            TheSave(baseVecino + 536 + 1233) = &HFF

            ' Looks for the tile word with high byte 0x50 and low byte neighbor + 1. For example,
            ' neighbor 0 matches 0x5001, and that tile is turned into the empty word.
            casa = buscarEnMapa(&H50, vecino + 1)
            borrarCasa(CByte(casa.X), CByte(casa.Y))
            mapa.Refresh()

            ComboNeighbor.Items(vecino) = "<empty>"
            ' Replacing the item does not raise SelectedIndexChanged under Mono, so the buttons are
            ' updated here for the now empty slot.
            UpdateAnimal(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Lists the neighbor's 8 entries of 104 bytes each, skipping those whose name at offset 12 is
    ''' empty, in one message box.
    ''' </summary>
    Private Sub InfoNeighbor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InfoNeighbor.Click
        Dim vecino As Integer
        vecino = ComboNeighbor.SelectedIndex

        ' Entry i starts at baseVecino + 104 * i; its text fields are at +2, +12 and +74 and its
        ' number at +84.
        Dim baseVecino As Integer = 35388 + 1792 * vecino
        Dim str As String = "knows: "
        Dim i As Integer = 0
        While i <= 7
            ' getString is called again for each field rather than cached; each call only reads
            ' TheSave.
            If Not getString(baseVecino + 12 + 104 * i, 8).Equals("") Then
                str = str & getString(baseVecino + 12 + 104 * i, 8) & " from " & getString(baseVecino + 2 + 104 * i, 8)
                ' The second name, at +74, is appended after a slash only when it differs from the
                ' one at +2.
                If Not getString(baseVecino + 74 + 104 * i, 8).Equals(getString(baseVecino + 2 + 104 * i, 8)) Then
                    str = str & "/" & getString(baseVecino + 74 + 104 * i, 8)
                End If
                ' The raw byte is shown as a decimal number from 0 to 255.
                str = str & " (friendship: " & TheSave(baseVecino + 84 + 104 * i) & ")"
                str = str & vbNewLine
            End If

            i = i + 1
        End While

        MessageBox.Show(str, "Friends")
    End Sub

    ''' <summary>
    ''' Redraws the preview for the newly selected pattern.
    ''' </summary>
    Private Sub ComboPatterns_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboPatterns.SelectedIndexChanged
        PicturePattern.Refresh()
    End Sub

    ''' <summary>
    ''' Draws the selected pattern as 32x32 pixels, each shown as a 2x2 block, so the preview is
    ''' 64x64. Empty names draw nothing.
    ''' </summary>
    Private Sub pattern_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PicturePattern.Paint
        Dim g As Graphics = e.Graphics

        Dim jugador As Integer = ComboPlayer.SelectedIndex
        Dim patron As Integer = ComboPatterns.SelectedIndex

        ' While a combo has no selection, its index is -1, so 0 is used instead to keep the
        ' address inside the player data.
        If jugador = -1 Then
            jugador = 0
        End If
        If patron = -1 Then
            patron = 0
        End If

        ' Same block layout as LoadPattern_Click: 552 bytes per pattern from each player's
        ' 8844-byte base.
        Dim addrPattern As Long = 12 + jugador * 8844 + 552 * patron
        ' The palette number is the high nibble of byte 550 of the block, so 0x30 selects palette
        ' 3.
        Dim paleta As Integer = Int(TheSave(addrPattern + 550) / 16)

        If getString(addrPattern + 534, 16).Equals("") Then
            Exit Sub
        End If

        For x As Integer = 0 To 15
            For y As Integer = 0 To 31
                Dim p1Temp As Integer
                Dim p2Temp As Integer

                ' Each of the 512 pixel bytes holds two pixels: the low nibble is drawn on the
                ' left (x * 4) and the high nibble on the right (x * 4 + 2). Nibble n uses colour
                ' n - 1 of the palette.
                p1Temp = Int(TheSave(addrPattern + y * 16 + x) / 16) - 1
                p2Temp = ((TheSave(addrPattern + y * 16 + x) Mod 16) - 1)

                ' Palette p starts at p * 45 in paletasPatterns. For example, palette 2 with
                ' nibble 5 reads bytes 2 * 45 + 4 * 3 = 102 to 104 as red, green and blue.
                Dim c1Temp As Integer = paleta * 15 * 3 + p1Temp * 3
                Dim c2Temp As Integer = paleta * 15 * 3 + p2Temp * 3
                Dim c1 As SolidBrush = New SolidBrush(Color.FromArgb(paletasPatterns(c1Temp), paletasPatterns(c1Temp + 1), paletasPatterns(c1Temp + 2)))
                Dim c2 As SolidBrush = New SolidBrush(Color.FromArgb(paletasPatterns(c2Temp), paletasPatterns(c2Temp + 1), paletasPatterns(c2Temp + 2)))

                ' Byte x of row y covers pixel columns 2x and 2x + 1, drawn 2 screen pixels wide.
                g.FillRectangle(c1, New Rectangle(2 + x * 4, y * 2, 2, 2))
                g.FillRectangle(c2, New Rectangle(x * 4, y * 2, 2, 2))
                c1.Dispose()
                c2.Dispose()

            Next
        Next
    End Sub

    ''' <summary>
    ''' Enables the look controls only for named players and shows their stored values. It also
    ''' relabels all 8 pattern entries with this player's pattern names.
    ''' </summary>
    Private Sub ComboPlayer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboPlayer.SelectedIndexChanged
        ' Empty players have name "" from load, so their looks cannot be edited.
        If Players(ComboPlayer.SelectedIndex).name.Equals("") Then
            FaceComboBox.Enabled = False
            HairStyleComboBox.Enabled = False
            HairColorComboBox.Enabled = False
            TanComboBox.Enabled = False
        Else
            FaceComboBox.Enabled = True
            HairStyleComboBox.Enabled = True
            HairColorComboBox.Enabled = True
            TanComboBox.Enabled = True

            ' Setting these indices raises the look handlers below, which write the same values
            ' back into Players.
            FaceComboBox.SelectedIndex = Players(ComboPlayer.SelectedIndex).face
            HairStyleComboBox.SelectedIndex = Players(ComboPlayer.SelectedIndex).hairStyle
            HairColorComboBox.SelectedIndex = Players(ComboPlayer.SelectedIndex).hairColor
            TanComboBox.SelectedIndex = Players(ComboPlayer.SelectedIndex).tan
        End If

        ' Reads each of the 8 pattern names from byte 534 of its block; an empty string is shown
        ' for unnamed patterns.
        For i As Integer = 0 To 7
            Dim addrPattern As Long = 12 + ComboPlayer.SelectedIndex * 8844 + 552 * i
            Me.ComboPatterns.Items(i) = getString(addrPattern + 534, 16)
        Next

    End Sub

    ''' <summary>
    ''' The four look handlers store the chosen index into Players for the selected player. The save
    ''' bytes are updated only by SaveSAV_Click.
    ''' </summary>
    Private Sub FaceComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FaceComboBox.SelectedIndexChanged
        Dim jugador As Integer
        jugador = ComboPlayer.SelectedIndex
        Players(jugador).face = Me.FaceComboBox.SelectedIndex
    End Sub

    Private Sub HairColorComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HairColorComboBox.SelectedIndexChanged
        Dim jugador As Integer
        jugador = ComboPlayer.SelectedIndex
        Players(jugador).hairColor = Me.HairColorComboBox.SelectedIndex
    End Sub

    Private Sub HairStyleComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HairStyleComboBox.SelectedIndexChanged
        Dim jugador As Integer
        jugador = ComboPlayer.SelectedIndex
        Players(jugador).hairStyle = Me.HairStyleComboBox.SelectedIndex
    End Sub

    Private Sub TanComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TanComboBox.SelectedIndexChanged
        Dim jugador As Integer
        jugador = ComboPlayer.SelectedIndex
        Players(jugador).tan = Me.TanComboBox.SelectedIndex
    End Sub

    ''' <summary>
    ''' Scans rows top to bottom, and left to right within a row, and returns the first cell whose
    ''' tile word has high byte b1 and low byte b2.
    ''' </summary>
    Private Function buscarEnMapa(ByVal b1 As Byte, ByVal b2 As Byte) As Point
        For y As Integer = 0 To 63
            For x As Integer = 0 To 63
                If TheSave(mapaPunteros(x, y).address) = b2 And TheSave(mapaPunteros(x, y).address + 1) = b1 Then
                    Return New Point(x, y)
                End If
            Next
        Next
        ' (-1, -1) is returned when no cell holds that word.
        Return New Point(-1, -1)
    End Function

    ''' <summary>
    ''' Turns the tile at map position (x, y) into the empty tile 0xF1/0xFF.
    ''' </summary>
    Private Sub borrarCasa(ByVal x As Byte, ByVal y As Byte)
        TheSave(mapaPunteros(x, y).address + 1) = &HFF
        TheSave(mapaPunteros(x, y).address) = &HF1
    End Sub

    ''' <summary>
    ''' A slot is occupied unless its name byte (offset 115 from 37012 + 1792 * n) is 0xFF.
    ''' DeleteNeighbor_Click sets that value when emptying a slot.
    ''' </summary>
    Private Function ExisteVecino(ByVal n As Integer) As Boolean
        Return TheSave(37012 + 1792 * n + 115) <> &HFF
    End Function

    ''' <summary>
    ''' Decodes at most maxString bytes from offset through the chars table, stopping at the first
    ''' zero byte. A zero first byte gives "".
    ''' </summary>
    Public Function getString(ByVal offset As Integer, ByVal maxString As Integer) As String
        Dim res As String = ""

        ' A name with no zero byte stops at the limit, so an 8-byte name yields at most 8 entries.
        For i As Integer = 0 To maxString - 1
            If TheSave(offset + i) = 0 Then
                Exit For
            End If
            ' An entry can be several characters, such as "(c00)", or a line break, so the result
            ' can be longer than the byte count.
            res = res & chars(TheSave(offset + i))
        Next

        Return res

    End Function

    ''' <summary>
    ''' Returns the 16-bit sum of the little-endian words in [offset, offset + length). With fixSum
    ''' set, it first stores a word at offset + length - 4 that brings the sum to zero modulo 65536,
    ''' and then returns the recomputed sum.
    ''' </summary>
    Private Function CalcChecksum(ByVal offset As Long, ByVal length As Long, ByVal fixSum As Boolean) As Long
        Dim check As Long
        Dim probar As Long
        Dim hexStr As String

        check = 0
        probar = offset

        ' Steps two bytes at a time, so length 90080 covers 45040 words.
        While probar <= (offset + length - 1)
            ' With fixSum, the checksum word's own slot is skipped, so its old value does not
            ' affect the new one.
            If probar <> (offset + length - 4) Or Not fixSum Then
                check = check + TheSave(probar + 1) * &H100 + TheSave(probar)
                ' The mask keeps the running sum to its low 16 bits, so the total wraps modulo
                ' 65536.
                check = check And &H8000FFFF
            End If
            probar = probar + 2
        End While

        If fixSum Then
            ' Subtracting from 0x10000 gives the word that completes the total. If the other words
            ' sum to 0x1234, the stored word is 0xEDCC, and 0x1234 + 0xEDCC = 0x10000, whose low
            ' 16 bits are zero. The text is always four hex digits of the low 16 bits, so a word
            ' below 0x1000 keeps its leading zeros and 0x10000 is stored as 0x0000.
            check = (&H10000 - check)

            hexStr = Hex(check And &HFFFF).PadLeft(4, "0"c)

            ' The word is stored little-endian: the high byte goes to offset + length - 3 and the
            ' low byte to offset + length - 4.
            TheSave(offset + length - 3) = Val("&H" + Mid(hexStr, 1, 2))
            TheSave(offset + length - 4) = Val("&H" + Mid(hexStr, 3, 2))

            ' Summing again with the new word included gives 0 when the fix worked, and that is
            ' what the caller gets back.
            check = CalcChecksum(offset, length, False)
        End If

        Return check
    End Function
End Class
