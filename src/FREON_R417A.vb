''' <summary>
''' Looks up R417A properties in a built-in table of comma-separated rows, one per whole degree from
''' -20 to 70, and writes them into the passed record. A single routine picks rows by temperature,
''' cuts fixed-width fields out of them with Mid and Val, converts their units, and derives enthalpy
''' differences, a pressure gain per degree, a design pressure and the saturation temperature that
''' matches it. Cooling (HeatOrCool = 2) reads rows at TE, TE+1, TE+5 and TU; any other value takes
''' the heating path, which reads rows TE and TE-1. A temperature outside the table, or a design
''' pressure above 28, sets an error code, zeroes most outputs and returns early.
''' </summary>
Public Class FREON_R417A
    ''' <summary>
    ''' Results go into ARI fields and also into PressFreon, PsPrj and TsPrj, which are written
    ''' through the type name AriType rather than through the passed record. HeatOrCool, TE, TU and
    ''' FluidSaturTemp must be set before the call. Cooling also reads Dati.Ricircolo when TU is
    ''' close to FluidSaturTemp. Each error exit sets ErCode and ErMesg. Fields that an exit does
    ''' not reset keep whatever value they held when it ran.
    ''' </summary>
    Public Shared Sub R417A_ThermCaract(ByRef ARI As AriType.Aridata)
        'F1000 begin setup variables
        Dim RIF01, RIF00, RIF02, RIF06 As Single
        ' record00 is the TE row in both branches. record01 is the row one degree away: TE+1 for
        ' cooling and TE-1 for heating. record04 is the row five degrees above TE, record06 is the
        ' TU row, and record03 is the row under test in the search loops.
        Dim record01, record00, record06, record03, record04 As String
        ' HFG171 and HFG225 hold the fifth and sixth fields of the TE row. HFG380 holds the fifth
        ' field of the TU row. HFG446 is the scaled second field that each search loop compares
        ' with PreMax.
        Dim HGJ01, HGJ00, HFJ00, HFJ06, HFJ61, HFJ62, HFG171, HFG225, HFG380, HFG446 As Single
        ' Only indexes 1 to 91 are filled, for -20 to 70 degrees, so temperature T sits at index T
        ' + 21. Every row keeps the same column layout, and the fixed Mid offsets depend on it:
        ' fields 2, 3, 4, 5, 6, 9, 10, 11, 13, 14 and 15 start at characters 16, 24, 33, 42, 51,
        ' 77, 86, 95, 112, 121 and 129. Field 4 is padded to seven characters so the wider values
        ' from 51 degrees up still fit. A row edited without keeping these offsets is read
        ' wrongly.
        Dim RIFbip(150) As String
        ' PressHig and PressLow are field 2 of the TE row and of its neighbour row. RIFpi carries
        ' the temperature being tried during the search.
        Dim RIFpi, PressHig, PressLow As Single
        ' NumeroProve is a String, so the numbers assigned to it are converted to text before
        ' AirUt2.VirgP receives them.
        Dim NumeroProve As String
        RIFbip(1) = "-20 ,  0.2284, 0.1903, 1319.4,  10.326 , 173.82,  359.07,  0.9012,  1.6397, 1.2798,  0.8286,  91.218,  10.730, 309.02,  10.530, 4.6" '-20
        RIFbip(2) = "-19 ,  0.2374, 0.1983, 1316.1,  10.742 , 175.10,  359.67,  0.9062,  1.6391, 1.2822,  0.8324,  90.756,  10.811, 304.40,  10.575, 4.5" '-19
        RIFbip(3) = "-18 ,  0.2467, 0.2067, 1312.8,  11.172 , 176.39,  360.28,  0.9112,  1.6385, 1.2847,  0.8362,  90.295,  10.893, 299.87,  10.619, 4.5" '-18
        RIFbip(4) = "-17 ,  0.2563, 0.2152, 1309.4,  11.615 , 177.68,  360.88,  0.9162,  1.6379, 1.2871,  0.8402,  89.836,  10.974, 295.43,  10.663, 4.5" '-17
        RIFbip(5) = "-16 ,  0.2661, 0.2241, 1306.0,  12.071 , 178.97,  361.48,  0.9212,  1.6373, 1.2897,  0.8441,  89.377,  11.055, 291.07,  10.708, 4.5" '-16
        RIFbip(6) = "-15 ,  0.2762, 0.2332, 1302.7,  12.542 , 180.26,  362.08,  0.9262,  1.6367, 1.2922,  0.8481,  88.920,  11.137, 286.79,  10.752, 4.5" '-15
        RIFbip(7) = "-14 ,  0.2867, 0.2427, 1299.3,  13.027 , 181.56,  362.67,  0.9312,  1.6362, 1.2948,  0.8521,  88.463,  11.218, 282.60,  10.796, 4.4" '-14
        RIFbip(8) = "-13 ,  0.2974, 0.2524, 1295.9,  13.527 , 182.86,  363.27,  0.9362,  1.6357, 1.2975,  0.8562,  88.008,  11.300, 278.48,  10.840, 4.4" '-13
        RIFbip(9) = "-12 ,  0.3084, 0.2624, 1292.4,  14.042 , 184.16,  363.86,  0.9411,  1.6352, 1.3002,  0.8604,  87.553,  11.382, 274.43,  10.885, 4.4" '-12
        RIFbip(10) = "-11 ,  0.3198, 0.2727, 1289.0,  14.573 , 185.46,  364.45,  0.9461,  1.6347, 1.3029,  0.8645,  87.100,  11.464, 270.46,  10.929, 4.4" '-11
        RIFbip(11) = "-10 ,  0.3314, 0.2833, 1285.5,  15.119 , 186.77,  365.04,  0.9510,  1.6342, 1.3057,  0.8688,  86.648,  11.547, 266.56,  10.973, 4.3" '-10
        RIFbip(12) = "-9  ,  0.3434, 0.2942, 1282.1,  15.681 , 188.08,  365.63,  0.9559,  1.6337, 1.3085,  0.8730,  86.196,  11.629, 262.73,  11.016, 4.3" '- 9
        RIFbip(13) = "-8  ,  0.3557, 0.3055, 1278.6,  16.260 , 189.39,  366.21,  0.9609,  1.6333, 1.3114,  0.8774,  85.746,  11.712, 258.97,  11.060, 4.3" '- 8
        RIFbip(14) = "-7  ,  0.3683, 0.3171, 1275.1,  16.855 , 190.71,  366.79,  0.9658,  1.6328, 1.3143,  0.8817,  85.296,  11.795, 255.28,  11.104, 4.2" '- 7
        RIFbip(15) = "-6  ,  0.3813, 0.3290, 1271.6,  17.468 , 192.03,  367.37,  0.9707,  1.6324, 1.3173,  0.8862,  84.847,  11.878, 251.64,  11.148, 4.2" '- 6
        RIFbip(16) = "-5  ,  0.3946, 0.3412, 1268.0,  18.099 , 193.35,  367.95,  0.9756,  1.6320, 1.3203,  0.8906,  84.400,  11.962, 248.08,  11.191, 4.2" '- 5
        RIFbip(17) = "-4  ,  0.4083, 0.3538, 1264.4,  18.747 , 194.67,  368.53,  0.9805,  1.6316, 1.3234,  0.8952,  83.953,  12.045, 244.57,  11.235, 4.2" '- 4
        RIFbip(18) = "-3  ,  0.4223, 0.3668, 1260.9,  19.414 , 196.00,  369.10,  0.9854,  1.6312, 1.3265,  0.8998,  83.507,  12.129, 241.12,  11.278, 4.1" '- 3
        RIFbip(19) = "-2  ,  0.4367, 0.3801, 1257.3,  20.100 , 197.33,  369.67,  0.9902,  1.6308, 1.3297,  0.9044,  83.062,  12.213, 237.73,  11.321, 4.1" '- 2
        RIFbip(20) = "-1  ,  0.4515, 0.3937, 1253.6,  20.806 , 198.66,  370.24,  0.9951,  1.6304, 1.3329,  0.9091,  82.618,  12.298, 234.40,  11.365, 4.1" '- 1
        RIFbip(21) = "0   ,  0.4666, 0.4078, 1250.0,  21.531 , 200.00,  370.80,  1.0000,  1.6301, 1.3362,  0.9139,  82.175,  12.383, 231.12,  11.410, 4.0" '  0
        RIFbip(22) = "1   ,  0.4821, 0.4222, 1246.3,  22.276 , 201.34,  371.36,  1.0049,  1.6297, 1.3396,  0.9187,  81.733,  12.468, 227.90,  11.454, 4.0" '  1
        RIFbip(23) = "2   ,  0.4980, 0.4370, 1242.7,  23.042 , 202.68,  371.92,  1.0097,  1.6294, 1.3430,  0.9236,  81.291,  12.553, 224.73,  11.498, 4.0" '  2
        RIFbip(24) = "3   ,  0.5143, 0.4521, 1239.0,  23.830 , 204.03,  372.48,  1.0145,  1.6290, 1.3465,  0.9286,  80.851,  12.639, 221.61,  11.543, 4.0" '  3
        RIFbip(25) = "4   ,  0.5310, 0.4677, 1235.2,  24.639 , 205.38,  373.03,  1.0194,  1.6287, 1.3500,  0.9336,  80.411,  12.725, 218.53,  11.587, 3.9" '  4
        RIFbip(26) = "5   ,  0.5481, 0.4837, 1231.5,  25.470 , 206.73,  373.58,  1.0242,  1.6284, 1.3537,  0.9387,  79.972,  12.811, 215.51,  11.631, 3.9" '  5
        RIFbip(27) = "6   ,  0.5656, 0.5001, 1227.7,  26.324 , 208.09,  374.13,  1.0290,  1.6281, 1.3573,  0.9439,  79.534,  12.898, 212.54,  11.675, 3.9" '  6
        RIFbip(28) = "7   ,  0.5835, 0.5169, 1223.9,  27.201 , 209.45,  374.67,  1.0338,  1.6278, 1.3611,  0.9491,  79.096,  12.985, 209.61,  11.718, 3.9" '  7
        RIFbip(29) = "8   ,  0.6019, 0.5342, 1220.1,  28.103 , 210.82,  375.21,  1.0386,  1.6275, 1.3650,  0.9545,  78.660,  13.073, 206.72,  11.762, 3.8" '  8
        RIFbip(30) = "9   ,  0.6207, 0.5518, 1216.3,  29.028 , 212.19,  375.75,  1.0434,  1.6272, 1.3689,  0.9599,  78.224,  13.161, 203.88,  11.805, 3.8" '  9
        RIFbip(31) = "10  ,  0.6399, 0.5699, 1212.4,  29.979 , 213.56,  376.28,  1.0482,  1.6269, 1.3729,  0.9654,  77.789,  13.250, 201.08,  11.849, 3.8" ' 10
        RIFbip(32) = "11  ,  0.6595, 0.5885, 1208.5,  30.955 , 214.93,  376.81,  1.0530,  1.6266, 1.3770,  0.9710,  77.355,  13.339, 198.32,  11.892, 3.7" ' 11
        RIFbip(33) = "12  ,  0.6797, 0.6075, 1204.6,  31.958 , 216.31,  377.33,  1.0578,  1.6264, 1.3811,  0.9767,  76.921,  13.431, 195.61,  11.934, 3.7" ' 12
        RIFbip(34) = "13  ,  0.7002, 0.6269, 1200.6,  32.987 , 217.70,  377.86,  1.0626,  1.6261, 1.3854,  0.9824,  76.488,  13.523, 192.93,  11.977, 3.7" ' 13
        RIFbip(35) = "14  ,  0.7213, 0.6468, 1196.6,  34.045 , 219.08,  378.37,  1.0674,  1.6258, 1.3897,  0.9883,  76.056,  13.616, 190.29,  12.019, 3.6" ' 14
        RIFbip(36) = "15  ,  0.7428, 0.6672, 1192.6,  35.130 , 220.48,  378.89,  1.0722,  1.6256, 1.3942,  0.9943,  75.624,  13.710, 187.69,  12.061, 3.6" ' 15
        RIFbip(37) = "16  ,  0.7648, 0.6881, 1188.6,  36.244 , 221.87,  379.40,  1.0769,  1.6253, 1.3987,  1.0005,  75.193,  13.804, 185.13,  12.102, 3.6" ' 16
        RIFbip(38) = "17  ,  0.7872, 0.7095, 1184.5,  37.389 , 223.27,  379.90,  1.0817,  1.6250, 1.4034,  1.0068,  74.762,  13.902, 182.60,  12.144, 3.6" ' 17
        RIFbip(39) = "18  ,  0.8102, 0.7313, 1180.4,  38.563 , 224.68,  380.40,  1.0865,  1.6248, 1.4081,  1.0131,  74.332,  14.004, 180.10,  12.184, 3.5" ' 18
        RIFbip(40) = "19  ,  0.8336, 0.7537, 1176.3,  39.769 , 226.09,  380.90,  1.0912,  1.6245, 1.4130,  1.0197,  73.903,  14.108, 177.64,  12.224, 3.5" ' 19
        RIFbip(41) = "20  ,  0.8576, 0.7765, 1172.1,  41.008 , 227.50,  381.39,  1.0960,  1.6243, 1.4180,  1.0263,  73.474,  14.212, 175.21,  12.264, 3.5" ' 20
        RIFbip(42) = "21  ,  0.8820, 0.7999, 1167.9,  42.279 , 228.92,  381.88,  1.1008,  1.6240, 1.4231,  1.0331,  73.046,  14.318, 172.82,  12.303, 3.5" ' 21
        RIFbip(43) = "22  ,  0.9070, 0.8238, 1163.7,  43.584 , 230.34,  382.36,  1.1055,  1.6237, 1.4284,  1.0401,  72.619,  14.425, 170.45,  12.342, 3.4" ' 22
        RIFbip(44) = "23  ,  0.9325, 0.8483, 1159.4,  44.924 , 231.77,  382.83,  1.1103,  1.6235, 1.4337,  1.0472,  72.191,  14.534, 168.12,  12.380, 3.4" ' 23
        RIFbip(45) = "24  ,  0.9586, 0.8732, 1155.1,  46.300 , 233.20,  383.30,  1.1150,  1.6232, 1.4393,  1.0546,  71.765,  14.644, 165.81,  12.417, 3.4" ' 24
        RIFbip(46) = "25  ,  0.9852, 0.8988, 1150.8,  47.713 , 234.64,  383.77,  1.1198,  1.6230, 1.4449,  1.0621,  71.338,  14.756, 163.53,  12.454, 3.3" ' 25
        RIFbip(47) = "26  ,  1.0123, 0.9248, 1146.4,  49.163 , 236.08,  384.23,  1.1245,  1.6227, 1.4507,  1.0698,  70.912,  14.869, 161.29,  12.491, 3.3" ' 26
        RIFbip(48) = "27  ,  1.0400, 0.9515, 1142.0,  50.653 , 237.53,  384.68,  1.1293,  1.6224, 1.4567,  1.0777,  70.487,  14.984, 159.06,  12.526, 3.3" ' 27
        RIFbip(49) = "28  ,  1.0683, 0.9787, 1137.5,  52.183 , 238.99,  385.13,  1.1340,  1.6222, 1.4629,  1.0858,  70.062,  15.089, 156.87,  12.563, 3.3" ' 28
        RIFbip(50) = "29  ,  1.0971, 1.0065, 1133.0,  53.753 , 240.44,  385.57,  1.1388,  1.6219, 1.4692,  1.0942,  69.637,  15.208, 154.70,  12.598, 3.2" ' 29
        RIFbip(51) = "30  ,  1.1265, 1.0349, 1128.5,  55.367 , 241.91,  386.01,  1.1435,  1.6216, 1.4757,  1.1029,  69.212,  15.329, 152.56,  12.634, 3.2" ' 30
        RIFbip(52) = "31  ,  1.1564, 1.0639, 1123.9,  57.024 , 243.38,  386.44,  1.1483,  1.6213, 1.4824,  1.1117,  68.788,  15.453, 150.44,  12.668, 3.2" ' 31
        RIFbip(53) = "32  ,  1.1870, 1.0935, 1119.2,  58.726 , 244.86,  386.86,  1.1530,  1.6210, 1.4893,  1.1209,  68.364,  15.578, 148.34,  12.702, 3.1" ' 32
        RIFbip(54) = "33  ,  1.2181, 1.1237, 1114.6,  60.475 , 246.34,  387.27,  1.1578,  1.6207, 1.4964,  1.1304,  67.940,  15.706, 146.26,  12.760, 3.1" ' 33
        RIFbip(55) = "34  ,  1.2499, 1.1545, 1109.8,  62.272 , 247.83,  387.68,  1.1626,  1.6204, 1.5038,  1.1402,  67.516,  15.835, 144.21,  12.823, 3.1" ' 34
        RIFbip(56) = "35  ,  1.2823, 1.1860, 1105.0,  64.119 , 249.32,  388.08,  1.1673,  1.6201, 1.5114,  1.1503,  67.093,  15.967, 142.18,  12.888, 3.0" ' 35
        RIFbip(57) = "36  ,  1.3153, 1.2180, 1100.2,  66.017 , 250.82,  388.47,  1.1721,  1.6198, 1.5192,  1.1607,  66.669,  16.102, 140.17,  12.953, 3.0" ' 36
        RIFbip(58) = "37  ,  1.3489, 1.2508, 1095.3,  67.968 , 252.33,  388.86,  1.1769,  1.6194, 1.5273,  1.1715,  66.246,  16.240, 138.18,  13.021, 3.0" ' 37
        RIFbip(59) = "38  ,  1.3832, 1.2842, 1090.3,  69.973 , 253.85,  389.23,  1.1816,  1.6191, 1.5358,  1.1827,  65.823,  16.381, 136.21,  13.089, 3.0" ' 38
        RIFbip(60) = "39  ,  1.4181, 1.3182, 1085.3,  72.036 , 255.37,  389.60,  1.1864,  1.6187, 1.5445,  1.1944,  65.399,  16.524, 134.26,  13.160, 2.9" ' 39
        RIFbip(61) = "40  ,  1.4536, 1.3530, 1080.3,  74.157 , 256.90,  389.96,  1.1912,  1.6183, 1.5535,  1.2065,  64.976,  16.672, 132.33,  13.232, 2.9" ' 40
        RIFbip(62) = "41  ,  1.4899, 1.3884, 1075.1,  76.339 , 258.43,  390.31,  1.1960,  1.6180, 1.5629,  1.2190,  64.553,  16.822, 130.42,  13.306, 2.8" ' 41
        RIFbip(63) = "42  ,  1.5268, 1.4245, 1069.9,  78.584 , 259.98,  390.65,  1.2008,  1.6176, 1.5726,  1.2321,  64.129,  16.977, 128.52,  13.382, 2.8" ' 42
        RIFbip(64) = "43  ,  1.5643, 1.4613, 1064.7,  80.894 , 261.53,  390.98,  1.2056,  1.6171, 1.5828,  1.2456,  63.706,  17.135, 126.63,  13.460, 2.8" ' 43
        RIFbip(65) = "44  ,  1.6026, 1.4989, 1059.3,  83.273 , 263.09,  391.30,  1.2104,  1.6167, 1.5934,  1.2598,  63.282,  17.297, 124.77,  13.540, 2.8" ' 44
        RIFbip(66) = "45  ,  1.6415, 1.5371, 1053.9,  85.722 , 264.66,  391.61,  1.2153,  1.6163, 1.6044,  1.2746,  62.858,  17.464, 122.92,  13.622, 2.7" ' 45
        RIFbip(67) = "46  ,  1.6812, 1.5761, 1048.4,  88.245 , 266.24,  391.90,  1.2201,  1.6158, 1.6159,  1.2900,  62.434,  17.636, 121.08,  13.707, 2.7" ' 46
        RIFbip(68) = "47  ,  1.7216, 1.6159, 1042.9,  90.844 , 267.83,  392.19,  1.2249,  1.6153, 1.6279,  1.3062,  62.009,  17.813, 119.26,  13.794, 2.7" ' 47
        RIFbip(69) = "48  ,  1.7627, 1.6564, 1037.2,  93.523 , 269.42,  392.47,  1.2298,  1.6148, 1.6405,  1.3231,  61.584,  17.995, 117.44,  13.884, 2.6" ' 48
        RIFbip(70) = "49  ,  1.8045, 1.6976, 1031.5,  96.286 , 271.03,  392.73,  1.2346,  1.6143, 1.6537,  1.3408,  61.159,  18.183, 115.65,  13.977, 2.6" ' 49
        RIFbip(71) = "50  ,  1.8470, 1.7397, 1025.7,  99.136 , 272.64,  392.98,  1.2395,  1.6137, 1.6675,  1.3594,  60.733,  18.377, 113.86,  14.072, 2.6" ' 50
        RIFbip(72) = "51  ,  1.8903, 1.7825, 1019.8,  102.08 , 274.27,  393.22,  1.2444,  1.6131, 1.6821,  1.3790,  60.307,  18.577, 112.08,  14.170, 2.5" ' 51
        RIFbip(73) = "52  ,  1.9344, 1.8261, 1013.7,  105.11 , 275.91,  393.44,  1.2493,  1.6125, 1.6975,  1.3997,  59.881,  18.785, 110.32,  14.272, 2.5" ' 52
        RIFbip(74) = "53  ,  1.9792, 1.8705, 1007.6,  108.25 , 277.56,  393.65,  1.2543,  1.6119, 1.7137,  1.4215,  59.454,  18.999, 108.56,  14.377, 2.5" ' 53
        RIFbip(75) = "54  ,  2.0248, 1.9158, 1001.4,  111.49 , 279.22,  393.84,  1.2592,  1.6112, 1.7308,  1.4445,  59.026,  19.222, 106.81,  14.486, 2.4" ' 54
        RIFbip(76) = "55  ,  2.0712, 1.9619, 995.05,  114.84 , 280.89,  394.01,  1.2642,  1.6105, 1.7489,  1.4689,  58.598,  19.454, 105.07,  14.599, 2.4" ' 55
        RIFbip(77) = "56  ,  2.1184, 2.0089, 988.58,  118.31 , 282.58,  394.17,  1.2692,  1.6097, 1.7682,  1.4948,  58.170,  19.694, 103.34,  14.716, 2.4" ' 56
        RIFbip(78) = "57  ,  2.1664, 2.0567, 981.99,  121.90 , 284.28,  394.31,  1.2742,  1.6089, 1.7887,  1.5224,  57.741,  19.945, 101.61,  14.837, 2.3" ' 57
        RIFbip(79) = "58  ,  2.2153, 2.1054, 975.26,  125.62 , 285.99,  394.43,  1.2792,  1.6081, 1.8106,  1.5518,  57.311,  20.215, 99.884,  14.963, 2.3" ' 58
        RIFbip(80) = "59  ,  2.2649, 2.1550, 968.38,  129.48 , 287.72,  394.54,  1.2843,  1.6073, 1.8341,  1.5832,  56.881,  20.499, 98.164,  15.094, 2.3" ' 59
        RIFbip(81) = "60  ,  2.3154, 2.2054, 961.36,  133.49 , 289.46,  394.62,  1.2893,  1.6063, 1.8592,  1.6170,  56.451,  20.797, 96.448,  15.231, 2.2" ' 60
        RIFbip(82) = "61  ,  2.3667, 2.2569, 954.17,  137.65 , 291.23,  394.67,  1.2945,  1.6054, 1.8863,  1.6532,  56.020,  21.110, 94.733,  15.373, 2.2" ' 61
        RIFbip(83) = "62  ,  2.4189, 2.3092, 946.80,  141.98 , 293.01,  394.71,  1.2996,  1.6044, 1.9155,  1.6924,  55.590,  21.439, 93.019,  15.522, 2.1" ' 62
        RIFbip(84) = "63  ,  2.4720, 2.3625, 939.25,  146.48 , 294.80,  394.71,  1.3048,  1.6033, 1.9472,  1.7347,  55.159,  21.785, 91.304,  15.678, 2.1" ' 63
        RIFbip(85) = "64  ,  2.5260, 2.4168, 931.50,  151.18 , 296.62,  394.69,  1.3100,  1.6021, 1.9817,  1.7808,  54.729,  22.151, 89.586,  15.841, 2.1" ' 64
        RIFbip(86) = "65  ,  2.5808, 2.4721, 923.53,  156.08 , 298.46,  394.64,  1.3153,  1.6009, 2.0194,  1.8310,  54.299,  22.537, 87.865,  16.013, 2.0" ' 65
        RIFbip(87) = "66  ,  2.6366, 2.5284, 915.32,  161.20 , 300.33,  394.56,  1.3206,  1.5996, 2.0608,  1.8862,  53.870,  22.947, 86.138,  16.193, 2.0" ' 66
        RIFbip(88) = "67  ,  2.6933, 2.5857, 906.87,  166.56 , 302.22,  394.44,  1.3260,  1.5983, 2.1066,  1.9469,  53.444,  23.383, 84.403,  16.384, 1.9" ' 67
        RIFbip(89) = "68  ,  2.7509, 2.6441, 898.13,  172.19 , 304.13,  394.29,  1.3315,  1.5968, 2.1575,  2.0142,  53.019,  23.847, 82.658,  16.585, 1.9" ' 68
        RIFbip(90) = "69  ,  2.8095, 2.7035, 889.09,  178.10 , 306.08,  394.09,  1.3370,  1.5952, 2.2144,  2.0892,  52.599,  24.344, 80.900,  16.799, 1.8" ' 69
        RIFbip(91) = "70  ,  2.8690, 2.7641, 879.72,  184.33 , 308.06,  393.85,  1.3425,  1.5935, 2.2786,  2.1734,  52.183,  24.876, 79.127,  17.026, 1.8" ' 70

        'F2030 dati freon

        ARI.RefrigNam = "R417A"
        '-----------------------------------------------------------------------------------------------
        If ARI.HeatOrCool = 2 Then
            ' Both ends are checked here. The error is raised before anything but
            ' RefrigNam is written.
            If ARI.TE < -20 Or CInt(ARI.TE) > 65 Or CInt(ARI.TU) < -20 Or CInt(ARI.TU) > 70 Then
                ' This exit runs before any row is read, so a TE or TU outside the checked range
                ' never indexes the table.
                ARI.ErCode = "048"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                AriType.PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If

            ' CInt rounds TE to the nearest degree, so TE 0.4 reads the 0 row. TE+5 stays within
            ' 70 because TE is limited to 65 above.
            record00 = RIFbip(CInt(ARI.TE) + 21)
            record01 = RIFbip(CInt(ARI.TE) + 1 + 21)
            record04 = RIFbip(CInt(ARI.TE) + 5 + 21)

            ' Field 15 of the TE+1 row; TE 0 reads row 1 and gets 4.0. It sets how far
            ' InletSaturTemp falls below FluidSaturTemp further down.
            RIF06 = Val(Mid(record01, 129, 3))
            ARI.EnvelopDrop = RIF06
            ' TU is checked above to lie between -20 and 70.
            record06 = RIFbip(ARI.TU + 21)

            '..............................................dati per cp gas
            HGJ00 = ARI.TE '       Temp
            HGJ01 = ARI.TU

            'la temp butb
            '..............................................dati per cp liq
            RIF00 = Val(Mid(record00, 121, 6)) '   visco liq gas
            ' Fields of the TE row: 14 and 13 feed the two viscosities, and 4 and 3 the gas and
            ' liquid densities. Field 11 feeds the conductivity, 10 and 9 the gas and liquid heat
            ' capacities, and 5 and 6 the enthalpies whose difference gives EvapoDeltEnt.
            RIF01 = Val(Mid(record00, 112, 6)) '   visco liq
            RIF02 = Val(Mid(record00, 33, 7)) '   density gas   0.04892
            HFJ62 = Val(Mid(record00, 24, 6)) '   Density liq
            HFJ61 = Val(Mid(record00, 95, 6)) '   CQL conduttivita liq
            HFJ00 = Val(Mid(record00, 86, 6)) '   cQG calore specifico gas
            HFJ06 = Val(Mid(record00, 77, 6)) '   cpl indica quanta pressure gradiente
            HFG171 = Val(Mid(record00, 42, 6)) '11 enthalpy liq
            HFG225 = Val(Mid(record00, 51, 6)) '22 enthalpy gas
            '------------------------------
            HFG380 = Val(Mid(record06, 42, 6)) '12 enthalpy gas butb

            '       ------------------------------
            PressHig = Val(Mid(record00, 16, 6)) '38 'press alta
            PressLow = Val(Mid(record01, 16, 6)) '10 'press low
            ' Viscosities are divided by 100000 and densities by 1000. Heat capacities are divided
            ' by 4.1868 to go from kJ to kcal; TE 0 gives LiqHeatCapac 1.3362 / 4.1868 = 0.319.
            ' Conductivity is divided by 1000 and then multiplied by 0.86.
            ARI.GasViscoPoise = RIF00 / 100000 ' gas visco
            ARI.ViscoPoise = RIF01 / 100000 ' liq visco
            ARI.GasDensity = RIF02 / 1000 ' gas density
            ARI.LiqDensity = HFJ62 / 1000
            ARI.LiqHeatCapac = HFJ06 / 4.1868 ' cj liq poi cal
            ARI.CpRefGas = HFJ00 / 4.1868 ' cj gas poi cal
            ARI.LiqConduct = (HFJ61 / 1000) * 0.86 ' conduttivita liq
            ' Pressure gain over one table step, field 2 of row TE+1 minus row TE, scaled by
            ' 101.972. TE 0 gives (0.4222 - 0.4078) * 101.972 = 1.468.
            ARI.mH2oPerGrado = (PressLow - PressHig) * 101.972 / 1
            ' )........................................................begin
            AriType.PressFreon = Val(Mid(record00, 16, 5)) * 10             'press freon kgr
            ' Enthalpy difference of the TE row in kcal. TE 0 gives (370.80 - 200.00) / 4.1868 =
            ' 40.80. Field 6 exceeds field 5 in every row, so this is never zero when used as a
            ' divisor below.
            ARI.EvapoDeltEnt = (HFG225 - HFG171) / 4.1868
            ' Gas enthalpy at TE minus the fifth field of the TU row. TE 0 with TU 30 gives
            ' (370.80 - 241.91) / 4.1868 = 30.79.
            ARI.FreonDJ = (HFG225 - HFG380) / 4.1868
            ARI.GasOutFract = 1
            ' The inlet fraction is what remains of 1 after the FreonDJ share of EvapoDeltEnt is
            ' taken away. The example gives 1 - 30.79 / 40.80 = 0.245.
            ARI.GasInFract = ARI.GasOutFract - ARI.FreonDJ / ARI.EvapoDeltEnt
            ' When TU lies within 5 degrees of FluidSaturTemp, the TU-row result is replaced.
            ' FreonDJ and GasOutFract are divided by what AirUt2.DecP returns for Dati.Ricircolo,
            ' and GasInFract becomes 0, so the full envelope drop applies below.
            If Math.Abs(ARI.TU - ARI.FluidSaturTemp) < 5 Then
                HGJ01 = ARI.TU
                ARI.FreonDJ = ARI.EvapoDeltEnt / AirUt2.DecP(ARI.Dati.Ricircolo)
                ARI.GasInFract = 0
                ARI.GasOutFract = 1 / AirUt2.DecP(ARI.Dati.Ricircolo)
            End If

            ' The envelope drop is weighted by the liquid share 1 - GasInFract. With a drop of 4.0
            ' and GasInFract 0.245, the inlet is 4.0 * 0.755 = 3.02 degrees below FluidSaturTemp.
            ARI.InletSaturTemp = ARI.FluidSaturTemp - ARI.EnvelopDrop * (1 - ARI.GasInFract)
            ' Field 2 of the TE row times 10; TE 0 gives 4.078.
            AriType.PressFreon = PressHig * 10

            ' Design pressure is field 2 of the TE+5 row times 10, less 1, plus 15 percent. TE 0
            ' reads row 5: (4.837 - 1) * 1.15 = 4.41.
            NumeroProve = (Val(Mid(record04, 16, 6)) * 10 - 1) * 1.15
            ARI.PreMax = AirUt2.VirgP(NumeroProve)
            ' PsPrj reads the number back out of the text in PreMax, so the limit test below works
            ' on the value as VirgP formatted it.
            AriType.PsPrj = Val(ARI.PreMax)
            ' The limit is passed once the TE+5 row reaches 67 degrees (about 28.6; 66 gives about
            ' 27.9), so TE of 62 to 65 ends here.
            If AriType.PsPrj > 28 Then
                ' Code 084 means the design pressure is over 28. GasInFract and InletSaturTemp
                ' were already set above, and this exit keeps those values.
                ARI.ErCode = "084"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND - Ps max"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                AriType.PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If
            ' The search starts from the temperature of the TE+5 row, read from its first four
            ' characters; for TE 0 this is 5.
            RIFpi = Val(Mid(record04, 1, 4))
            ' Design pressures below 10 become 10, with a fixed TempMax of 29. TE 20 reaches this
            ' case, since row 25 gives (8.988 - 1) * 1.15 = 9.19. TsPrj is not assigned on this
            ' path.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "29"
                AriType.PsPrj = 10
                RIFpi = 29
            Else

                ' Climbs one degree at a time, starting from the row after the start row. It stops
                ' at the first row whose field 2 times 10, less 1, reaches PreMax.
                Do
                    RIFpi = RIFpi + 1
                    record03 = RIFbip(RIFpi + 21)
                    HFG446 = Val(Mid(record03, 16, 6)) * 10 - 1
                    ' )........................................................ end
                    If HFG446 >= Val(ARI.PreMax) Then Exit Do
                Loop Until RIFpi > 70

                ' Steps back to the last row that was still below PreMax. With PreMax read as
                ' 12.49 (TE 30, row 35), rows 36 to 39 give 11.18 to 12.18 and row 40 gives 12.53.
                ' TempMax and TsPrj therefore become 39.
                RIFpi = RIFpi - 1
                NumeroProve = RIFpi
                ARI.TempMax = AirUt2.VirgP(NumeroProve)
                AriType.TsPrj = RIFpi
            End If
        Else
            '-- riscaldamento-------------------------------------------------------------
            If ARI.TU > 70 Or CInt(ARI.TE) < -19 Then
                ' Code 048 on the heating path means TU is above 70 or TE rounds below -19. As in
                ' cooling, no table row has been read yet.
                ARI.ErCode = "048"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                AriType.PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                ARI.ExtraPED = 0
                Exit Sub
            End If
            ' The check above covers TU and the lower end of TE. Rows TE and TE - 1 are read, so TE
            ' must lie between -19 and 70.
            record00 = RIFbip(CInt(ARI.TE) + 21)
            ' Here the neighbour row is one degree below TE, so the gradient and the envelope drop
            ' look back rather than forward as in cooling.
            record01 = RIFbip(CInt(ARI.TE) - 1 + 21)
            ' Field 15 of the TE-1 row; TE 40 reads row 39 and gets 2.9.
            RIF06 = Val(Mid(record01, 129, 3))
            ARI.EnvelopDrop = RIF06
            '..............................................dati per cp gas
            HGJ00 = ARI.TE '       Temp
            ' The field offsets and unit conversions match the cooling branch and are all taken
            ' from the TE row.
            RIF00 = Val(Mid(record00, 121, 6)) '   visco liq gas
            RIF01 = Val(Mid(record00, 112, 6)) '   visco liq
            RIF02 = Val(Mid(record00, 33, 7)) '   density gas   0.04892
            HFJ62 = Val(Mid(record00, 24, 6)) '   Density liq
            HFJ61 = Val(Mid(record00, 95, 6)) '   CQL conduttivita liq
            HFJ00 = Val(Mid(record00, 86, 6)) '   cQG calore specifico gas
            HFJ06 = Val(Mid(record00, 77, 6)) '   cpl indica quanta pressure gradiente
            HFG171 = Val(Mid(record00, 42, 6)) '11 enthalpy liq
            HFG225 = Val(Mid(record00, 51, 6)) '22 enthalpy gas
            '------------------------------
            PressHig = Val(Mid(record00, 16, 6)) '        ' freon press alta
            PressLow = Val(Mid(record01, 16, 6)) '        ' freon press low
            ARI.GasViscoPoise = RIF00 / 100000  '                gas visco
            ARI.ViscoPoise = RIF01 / 100000 '                    liq visco
            ARI.GasDensity = RIF02 / 1000  '                  gas density
            ARI.LiqDensity = HFJ62 / 1000
            ARI.LiqHeatCapac = HFJ06 / 4.1868 '        cj liq poi cal
            ARI.CpRefGas = HFJ00 / 4.1868 '        cj gas poi cal
            ARI.LiqConduct = (HFJ61 / 1000) * 0.86
            ' Row TE minus row TE-1, positive because field 2 rises with temperature. TE 40 gives
            ' (1.3530 - 1.3182) * 101.972 = 3.55.
            ARI.mH2oPerGrado = (PressHig - PressLow) * 101.972 / 1
            '***                                ' m3/hr/gradi
            AriType.PressFreon = Val(Mid(record00, 16, 6)) * 10             'press freon kgr
            '                   cal/kg - cp liquid
            '                    cpg gas - cps liq + sfu lati
            '                   assorb /evaporan
            '                                    gas out-fract
            '                    gradiente L/v
            ARI.EvapoDeltEnt = (HFG225 - HFG171) / 4.1868
            '                          (1-x)cape    gr0/v     effetto utile
            ARI.FreonDJ = ARI.EvapoDeltEnt + ARI.CpRefGas * (ARI.TU - ARI.FluidSaturTemp)
            ' FreonDJ above adds the gas heat capacity times the rise of TU over FluidSaturTemp to
            ' the latent value. TE 40 with a 10 degree rise gives 31.78 + 0.2882 * 10 = 34.66.
            ' PressFreon is then reassigned from PressHig, replacing the value set just before.
            AriType.PressFreon = PressHig * 10
            ' Unlike cooling, the design pressure comes from the TE row itself. TE 40 gives (13.53
            ' - 1) * 1.15 = 14.41.
            NumeroProve = (AriType.PressFreon - 1) * 1.15  'max pressure 15% + low
            ARI.PreMax = AirUt2.VirgP(NumeroProve)
            AriType.PsPrj = Val(ARI.PreMax)
            ' The limit is first passed at the TE 67 row, which gives 28.59 (row 66 gives 27.93).
            ' So TE 67 to 70 ends here with code 084.
            If AriType.PsPrj > 28 Then
                ARI.ErCode = "084"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND - Ps max"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                AriType.PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                ARI.ExtraPED = 0
                Exit Sub
            End If
            ' The start is TE's own row, so the first row tested is TE+1. Cooling instead starts
            ' five degrees higher.
            RIFpi = Val(Mid(record00, 1, 4))
            ' Same clamp as cooling. TE 20 gives (7.765 - 1) * 1.15 = 7.78 and is raised to 10
            ' with TempMax 29.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "29"
                AriType.PsPrj = 10
                RIFpi = 29
            Else
                Do
                    RIFpi = RIFpi + 1
                    record03 = RIFbip(RIFpi + 21)
                    ' The row's pressure is scaled as in the design formula but without the 15
                    ' percent margin. The search therefore finds the warmest whole degree whose
                    ' scaled value stays under PreMax.
                    HFG446 = Val(Mid(record03, 16, 6)) * 10 - 1
                    If HFG446 >= Val(ARI.PreMax) Then Exit Do
                Loop Until RIFpi > 70
                ' TE 40 with PreMax 14.41: rows 41 to 45 give 12.88 to 14.37 and row 46 gives
                ' 14.76. TempMax and TsPrj therefore become 45.
                RIFpi = RIFpi - 1
                NumeroProve = RIFpi
                ARI.TempMax = AirUt2.VirgP(NumeroProve)
                AriType.TsPrj = RIFpi
            End If
        End If
    End Sub
End Class
