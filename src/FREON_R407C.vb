' Fills the refrigerant property fields of an AriType.Aridata record from a built-in table with
' one row for each whole temperature from -20 to 70. Rows are chosen by rounding TE and TU. When
' HeatOrCool is 2, the code reads the rows at TE, TE+1, TE+5 and TU. Otherwise it reads the rows
' at TE and TE-1. Both branches scale columns into the record and work out PreMax from column 3.
' They reject values above 34, then scan upward through the rows to find TempMax. Both branches
' read FluidSaturTemp, so the caller must set it first. Results also go to the shared
' AriType.PressFreon, PsPrj and TsPrj. On out-of-range input the code clears the outputs and sets
' ErCode.
Imports System.Math
Public Class FREON_R407C
    ''' <summary>
    ''' ARI is changed in place. The caller must set HeatOrCool, TE, TU and FluidSaturTemp, and also
    ''' Dati.Ricircolo for the HeatOrCool = 2 path. Every early exit leaves ErCode, ErMesg and the
    ''' "&gt;&gt;"/"??" markers set, and zeroes the numeric outputs.
    ''' </summary>
    Public Shared Sub R407C_ThermCaract(ByRef ARI As AriType.Aridata)
        Dim Ps, Vcg, Vcl, Hxgc, Hlxc, Cg, Cpl, Tx, Lambda, Hev, Dhj As Single
        Dim Behavior, Caract, Temp1, Temp2, data As String
        Dim Cpf, pf, ppf, Hf, Hg, Ltur, Vlk, Gk, hfgx, Occh, Hfx, Pressx, Vgk, Hgx As Single
        Dim Tfx, Vfx, Vl As Single
        Dim Temsat, ttp As Single
        Dim Stringa As String
        ' Slot k holds the row for temperature k - 21, so Tabella(1) is -20 and Tabella(91) is 70.
        ' Slot 0 and slots 92 to 150 stay Nothing, so the code turns each temperature into an
        ' index by adding 21.
        Dim Tabella(150) As String

        ' Every row uses fixed character widths, and the code reads fields with Mid at set
        ' positions: 1 (temperature), 16 (column 3), 24, 33, 42, 51, 77, 86, 95, 112, 121 and 129
        ' (last column). Columns 2, 8, 9 and 13 are never read. A new row must keep every field
        ' starting at the same position, or Val will read a neighbouring field.
        Tabella(1) = "-20 ,  0.280,  0.215,  1305.50, 9.429  , 172.24,  399.15,  0.895,   1.804,  1.3580,  0.8551,  111.170, 10.434, 279.630, 10.835, 6.6"
        Tabella(2) = "-19 ,  0.291,  0.224,  1302.20, 9.809  , 173.60,  399.70,  0.901,   1.803,  1.3604,  0.8597,  110.620, 10.504, 275.640, 10.881, 6.5"
        Tabella(3) = "-18 ,  0.302,  0.233,  1298.90, 10.202 , 174.96,  400.24,  0.906,   1.801,  1.3629,  0.8643,  110.070, 10.575, 271.720, 10.928, 6.5"
        Tabella(4) = "-17 ,  0.314,  0.243,  1295.50, 10.607 , 176.33,  400.78,  0.911,   1.800,  1.3654,  0.8689,  109.520, 10.646, 267.870, 10.974, 6.5"
        Tabella(5) = "-16 ,  0.326,  0.253,  1292.20, 11.024 , 177.70,  401.32,  0.917,   1.798,  1.3679,  0.8736,  108.970, 10.717, 264.100, 11.020, 6.5"
        Tabella(6) = "-15 ,  0.338,  0.263,  1288.80, 11.455 , 179.07,  401.85,  0.922,   1.797,  1.3706,  0.8783,  108.420, 10.788, 260.400, 11.066, 6.5"
        Tabella(7) = "-14 ,  0.351,  0.274,  1285.40, 11.899 , 180.45,  402.39,  0.927,   1.795,  1.3732,  0.8831,  107.880, 10.860, 256.760, 11.112, 6.4"
        Tabella(8) = "-13 ,  0.364,  0.285,  1282.00, 12.356 , 181.82,  402.92,  0.932,   1.794,  1.3759,  0.8879,  107.340, 10.932, 253.200, 11.159, 6.4"
        Tabella(9) = "-12 ,  0.377,  0.296,  1278.60, 12.827 , 183.20,  403.44,  0.938,   1.792,  1.3787,  0.8929,  106.790, 11.004, 249.690, 11.205, 6.4"
        Tabella(10) = "-11 ,  0.391,  0.308,  1275.10, 13.312 , 184.59,  403.97,  0.943,   1.791,  1.3815,  0.8978,  106.250, 11.077, 246.250, 11.251, 6.4"
        Tabella(11) = "-10 ,  0.405,  0.320,  1271.70, 13.812 , 185.97,  404.49,  0.948,   1.789,  1.3843,  0.9028,  105.710, 11.150, 242.870, 11.297, 6.4"
        Tabella(12) = "-9  ,  0.419,  0.332,  1268.20, 14.327 , 187.36,  405.00,  0.953,   1.788,  1.3873,  0.9079,  105.170, 11.225, 239.550, 11.344, 6.3"
        Tabella(13) = "-8  ,  0.434,  0.345,  1264.70, 14.857 , 188.75,  405.52,  0.959,   1.787,  1.3902,  0.9131,  104.630, 11.301, 236.290, 11.390, 6.3"
        Tabella(14) = "-7  ,  0.449,  0.358,  1261.20, 15.403 , 190.15,  406.03,  0.964,   1.785,  1.3933,  0.9183,  104.100, 11.378, 233.080, 11.436, 6.3"
        Tabella(15) = "-6  ,  0.465,  0.371,  1257.70, 15.964 , 191.55,  406.53,  0.969,   1.784,  1.3964,  0.9236,  103.560, 11.456, 229.930, 11.482, 6.3"
        Tabella(16) = "-5  ,  0.481,  0.385,  1254.20, 16.542 , 192.95,  407.04,  0.974,   1.783,  1.3995,  0.9289,  103.020, 11.534, 226.830, 11.528, 6.2"
        Tabella(17) = "-4  ,  0.498,  0.400,  1250.60, 17.136 , 194.35,  407.54,  0.979,   1.781,  1.4027,  0.9343,  102.490, 11.613, 223.780, 11.574, 6.2"
        Tabella(18) = "-3  ,  0.514,  0.414,  1247.10, 17.748 , 195.76,  408.04,  0.985,   1.780,  1.4060,  0.9398,  101.960, 11.692, 220.790, 11.620, 6.2"
        Tabella(19) = "-2  ,  0.532,  0.429,  1243.50, 18.377 , 197.17,  408.53,  0.990,   1.779,  1.4094,  0.9453,  101.430, 11.772, 217.840, 11.666, 6.2"
        Tabella(20) = "-1  ,  0.550,  0.445,  1239.80, 19.024 , 198.58,  409.02,  0.995,   1.778,  1.4128,  0.9510,  100.900, 11.853, 214.940, 11.712, 6.1"
        Tabella(21) = "0   ,  0.568,  0.461,  1236.20, 19.689 , 200.00,  409.51,  1.000,   1.776,  1.4163,  0.9567,  100.370, 11.934, 212.090, 11.758, 6.1"
        Tabella(22) = "1   ,  0.587,  0.477,  1232.60, 20.373 , 201.42,  409.99,  1.005,   1.775,  1.4198,  0.9625,  99.837 , 12.016, 209.280, 11.804, 6.1"
        Tabella(23) = "2   ,  0.606,  0.494,  1228.90, 21.076 , 202.84,  410.47,  1.010,   1.774,  1.4235,  0.9683,  99.309 , 12.099, 206.520, 11.849, 6.1"
        Tabella(24) = "3   ,  0.625,  0.511,  1225.20, 21.798 , 204.27,  410.94,  1.015,   1.773,  1.4272,  0.9743,  98.783 , 12.182, 203.800, 11.895, 6.1"
        Tabella(25) = "4   ,  0.645,  0.529,  1221.50, 22.541 , 205.70,  411.41,  1.021,   1.772,  1.4310,  0.9803,  98.257 , 12.267, 201.120, 11.940, 6.0"
        Tabella(26) = "5   ,  0.666,  0.547,  1217.80, 23.304 , 207.14,  411.88,  1.026,   1.770,  1.4349,  0.9864,  97.733 , 12.352, 198.480, 11.985, 6.0"
        Tabella(27) = "6   ,  0.687,  0.566,  1214.00, 24.089 , 208.58,  412.34,  1.031,   1.769,  1.4388,  0.9926,  97.209 , 12.438, 195.890, 12.030, 6.0"
        Tabella(28) = "7   ,  0.709,  0.585,  1210.20, 24.895 , 210.02,  412.79,  1.036,   1.768,  1.4429,  0.9989,  96.687 , 12.525, 193.330, 12.074, 6.0"
        Tabella(29) = "8   ,  0.731,  0.604,  1206.40, 25.723 , 211.47,  413.25,  1.041,   1.767,  1.4470,  1.0054,  96.165 , 12.612, 190.810, 12.119, 5.9"
        Tabella(30) = "9   ,  0.753,  0.624,  1202.60, 26.573 , 212.92,  413.69,  1.046,   1.766,  1.4513,  1.0119,  95.644 , 12.701, 188.330, 12.163, 5.9"
        Tabella(31) = "10  ,  0.776,  0.645,  1198.70, 27.447 , 214.37,  414.14,  1.051,   1.765,  1.4556,  1.0185,  95.125 , 12.791, 185.880, 12.207, 5.9"
        Tabella(32) = "11  ,  0.800,  0.666,  1194.90, 28.345 , 215.83,  414.58,  1.056,   1.764,  1.4601,  1.0252,  94.606 , 12.882, 183.470, 12.251, 5.8"
        Tabella(33) = "12  ,  0.824,  0.688,  1191.00, 29.267 , 217.29,  415.01,  1.061,   1.762,  1.4646,  1.0321,  94.088 , 12.974, 181.090, 12.294, 5.8"
        Tabella(34) = "13  ,  0.849,  0.710,  1187.00, 30.213 , 218.76,  415.44,  1.066,   1.761,  1.4692,  1.0390,  93.571 , 13.067, 178.740, 12.337, 5.8"
        Tabella(35) = "14  ,  0.874,  0.732,  1183.10, 31.186 , 220.23,  415.86,  1.071,   1.760,  1.4740,  1.0461,  93.055 , 13.161, 176.430, 12.380, 5.8"
        Tabella(36) = "15  ,  0.900,  0.756,  1179.10, 32.184 , 221.71,  416.28,  1.076,   1.759,  1.4789,  1.0533,  92.540 , 13.257, 174.150, 12.422, 5.7"
        Tabella(37) = "16  ,  0.926,  0.779,  1175.10, 33.210 , 223.19,  416.69,  1.081,   1.758,  1.4839,  1.0607,  92.026 , 13.353, 171.900, 12.464, 5.7"
        Tabella(38) = "17  ,  0.953,  0.804,  1171.00, 34.263 , 224.68,  417.10,  1.087,   1.757,  1.4890,  1.0682,  91.513 , 13.452, 169.680, 12.506, 5.7"
        Tabella(39) = "18  ,  0.981,  0.829,  1166.90, 35.344 , 226.17,  417.50,  1.092,   1.756,  1.4942,  1.0759,  91.000 , 13.556, 167.490, 12.547, 5.7"
        Tabella(40) = "19  ,  1.009,  0.854,  1162.80, 36.454 , 227.66,  417.89,  1.097,   1.755,  1.4996,  1.0837,  90.488 , 13.662, 165.320, 12.588, 5.6"
        Tabella(41) = "20  ,  1.038,  0.880,  1158.70, 37.594 , 229.16,  418.28,  1.102,   1.754,  1.5051,  1.0916,  89.977 , 13.770, 163.190, 12.628, 5.6"
        Tabella(42) = "21  ,  1.067,  0.907,  1154.50, 38.765 , 230.67,  418.67,  1.107,   1.753,  1.5108,  1.0998,  89.467 , 13.880, 161.080, 12.667, 5.6"
        Tabella(43) = "22  ,  1.097,  0.934,  1150.30, 39.967 , 232.18,  419.04,  1.112,   1.752,  1.5166,  1.1081,  88.958 , 13.991, 159.000, 12.706, 5.5"
        Tabella(44) = "23  ,  1.127,  0.962,  1146.10, 41.201 , 233.69,  419.41,  1.117,   1.751,  1.5226,  1.1167,  88.449 , 14.104, 156.940, 12.745, 5.5"
        Tabella(45) = "24  ,  1.159,  0.991,  1141.80, 42.469 , 235.21,  419.77,  1.122,   1.749,  1.5287,  1.1254,  87.941 , 14.220, 154.910, 12.783, 5.5"
        Tabella(46) = "25  ,  1.190,  1.020,  1137.50, 43.770 , 236.74,  420.13,  1.127,   1.748,  1.5350,  1.1343,  87.434 , 14.338, 152.900, 12.820, 5.4"
        Tabella(47) = "26  ,  1.223,  1.050,  1133.10, 45.107 , 238.27,  420.48,  1.132,   1.747,  1.5415,  1.1435,  86.927 , 14.458, 150.910, 12.857, 5.4"
        Tabella(48) = "27  ,  1.256,  1.080,  1128.80, 46.479 , 239.81,  420.82,  1.137,   1.746,  1.5482,  1.1529,  86.422 , 14.580, 148.950, 12.892, 5.4"
        Tabella(49) = "28  ,  1.290,  1.112,  1124.30, 47.889 , 241.35,  421.16,  1.142,   1.745,  1.5551,  1.1625,  85.916 , 14.693, 147.010, 12.953, 5.3"
        Tabella(50) = "29  ,  1.324,  1.143,  1119.90, 49.337 , 242.90,  421.48,  1.147,   1.744,  1.5621,  1.1724,  85.412 , 14.820, 145.090, 13.016, 5.3"
        Tabella(51) = "30  ,  1.359,  1.176,  1115.40, 50.824 , 244.46,  421.80,  1.152,   1.743,  1.5694,  1.1826,  84.908 , 14.949, 143.200, 13.081, 5.3"
        Tabella(52) = "31  ,  1.395,  1.209,  1110.80, 52.352 , 246.02,  422.11,  1.157,   1.742,  1.5769,  1.1930,  84.404 , 15.081, 141.320, 13.146, 5.3"
        Tabella(53) = "32  ,  1.431,  1.243,  1106.20, 53.921 , 247.59,  422.41,  1.162,   1.741,  1.5847,  1.2038,  83.901 , 15.216, 139.460, 13.213, 5.2"
        Tabella(54) = "33  ,  1.469,  1.278,  1101.60, 55.534 , 249.17,  422.71,  1.167,   1.740,  1.5927,  1.2149,  83.399 , 15.353, 137.620, 13.281, 5.2"
        Tabella(55) = "34  ,  1.506,  1.313,  1096.90, 57.190 , 250.75,  422.99,  1.172,   1.739,  1.6010,  1.2263,  82.897 , 15.494, 135.800, 13.351, 5.1"
        Tabella(56) = "35  ,  1.545,  1.349,  1092.10, 58.893 , 252.34,  423.27,  1.177,   1.737,  1.6095,  1.2381,  82.396 , 15.639, 134.000, 13.421, 5.1"
        Tabella(57) = "36  ,  1.584,  1.386,  1087.40, 60.643 , 253.94,  423.53,  1.182,   1.736,  1.6183,  1.2503,  81.895 , 15.787, 132.220, 13.494, 5.1"
        Tabella(58) = "37  ,  1.624,  1.424,  1082.50, 62.442 , 255.54,  423.79,  1.187,   1.735,  1.6275,  1.2629,  81.395 , 15.938, 130.450, 13.567, 5.0"
        Tabella(59) = "38  ,  1.665,  1.462,  1077.60, 64.291 , 257.15,  424.04,  1.192,   1.734,  1.6370,  1.2759,  80.894 , 16.094, 128.700, 13.642, 5.0"
        Tabella(60) = "39  ,  1.707,  1.501,  1072.70, 66.193 , 258.77,  424.27,  1.198,   1.733,  1.6468,  1.2894,  80.395 , 16.253, 126.960, 13.718, 4.9"
        Tabella(61) = "40  ,  1.749,  1.541,  1067.70, 68.148 , 260.40,  424.50,  1.203,   1.732,  1.6569,  1.3033,  79.896 , 16.417, 125.240, 13.796, 4.9"
        Tabella(62) = "41  ,  1.792,  1.582,  1062.60, 70.160 , 262.04,  424.71,  1.208,   1.730,  1.6675,  1.3178,  79.397 , 16.586, 123.540, 13.876, 4.9"
        Tabella(63) = "42  ,  1.836,  1.624,  1057.50, 72.230 , 263.68,  424.92,  1.213,   1.729,  1.6785,  1.3328,  78.898 , 16.759, 121.850, 13.957, 4.8"
        Tabella(64) = "43  ,  1.881,  1.666,  1052.30, 74.359 , 265.34,  425.11,  1.218,   1.728,  1.6899,  1.3484,  78.400 , 16.938, 120.170, 14.041, 4.8"
        Tabella(65) = "44  ,  1.926,  1.710,  1047.00, 76.552 , 267.00,  425.29,  1.223,   1.727,  1.7018,  1.3646,  77.902 , 17.122, 118.500, 14.126, 4.7"
        Tabella(66) = "45  ,  1.972,  1.754,  1041.70, 78.809 , 268.67,  425.45,  1.228,   1.725,  1.7143,  1.3815,  77.404 , 17.311, 116.850, 14.213, 4.7"
        Tabella(67) = "46  ,  2.019,  1.799,  1036.30, 81.134 , 270.35,  425.60,  1.233,   1.724,  1.7272,  1.3991,  76.906 , 17.507, 115.210, 14.301, 4.6"
        Tabella(68) = "47  ,  2.067,  1.845,  1030.80, 83.529 , 272.04,  425.74,  1.238,   1.723,  1.7408,  1.4174,  76.409 , 17.709, 113.590, 14.393, 4.6"
        Tabella(69) = "48  ,  2.116,  1.891,  1025.30, 85.997 , 273.75,  425.87,  1.244,   1.722,  1.7549,  1.4366,  75.912 , 17.918, 111.970, 14.486, 4.5"
        Tabella(70) = "49  ,  2.166,  1.939,  1019.60, 88.542 , 275.46,  425.98,  1.249,   1.720,  1.7698,  1.4567,  75.415 , 18.135, 110.360, 14.582, 4.5"
        Tabella(71) = "50  ,  2.216,  1.988,  1013.90, 91.166 , 277.18,  426.07,  1.254,   1.719,  1.7854,  1.4777,  74.918 , 18.359, 108.760, 14.680, 4.5"
        Tabella(72) = "51  ,  2.267,  2.037,  1008.10, 93.873 , 278.92,  426.15,  1.259,   1.717,  1.8018,  1.4998,  74.422 , 18.591, 107.180, 14.780, 4.4"
        Tabella(73) = "52  ,  2.319,  2.088,  1002.20, 96.668 , 280.67,  426.22,  1.264,   1.716,  1.8191,  1.5229,  73.925 , 18.833, 105.600, 14.884, 4.4"
        Tabella(74) = "53  ,  2.373,  2.139,  996.23 , 99.553 , 282.43,  426.26,  1.270,   1.714,  1.8373,  1.5473,  73.429 , 19.086, 104.030, 14.990, 4.3"
        Tabella(75) = "54  ,  2.426,  2.192,  990.14 , 102.530, 284.20,  426.29,  1.275,   1.713,  1.8565,  1.5730,  72.932 , 19.350, 102.460, 15.100, 4.3"
        Tabella(76) = "55  ,  2.481,  2.245,  983.93 , 105.620, 285.99,  426.29,  1.280,   1.711,  1.8770,  1.6001,  72.436 , 19.625, 100.900, 15.212, 4.2"
        Tabella(77) = "56  ,  2.537,  2.300,  977.62 , 108.800, 287.79,  426.28,  1.285,   1.710,  1.8986,  1.6288,  71.940 , 19.912, 99.352 , 15.329, 4.2"
        Tabella(78) = "57  ,  2.594,  2.356,  971.18 , 112.100, 289.61,  426.25,  1.291,   1.708,  1.9217,  1.6592,  71.445 , 20.211, 97.805 , 15.448, 4.1"
        Tabella(79) = "58  ,  2.651,  2.412,  964.62 , 115.520, 291.44,  426.19,  1.296,   1.706,  1.9463,  1.6915,  70.949 , 20.524, 96.263 , 15.572, 4.0"
        Tabella(80) = "59  ,  2.710,  2.470,  957.92 , 119.060, 293.29,  426.11,  1.302,   1.705,  1.9726,  1.7259,  70.454 , 20.851, 94.723 , 15.701, 4.0"
        Tabella(81) = "60  ,  2.769,  2.529,  951.08 , 122.730, 295.16,  426.01,  1.307,   1.703,  2.0009,  1.7626,  69.959 , 21.195, 93.186 , 15.833, 3.9"
        Tabella(82) = "61  ,  2.830,  2.589,  944.09 , 126.540, 297.05,  425.87,  1.312,   1.701,  2.0313,  1.8019,  69.464 , 21.556, 91.651 , 15.971, 3.9"
        Tabella(83) = "62  ,  2.891,  2.650,  936.94 , 130.500, 298.96,  425.72,  1.318,   1.699,  2.0641,  1.8440,  68.970 , 21.935, 90.115 , 16.114, 3.8"
        Tabella(84) = "63  ,  2.954,  2.712,  929.61 , 134.620, 300.88,  425.53,  1.324,   1.697,  2.0997,  1.8894,  68.477 , 22.335, 88.579 , 16.263, 3.7"
        Tabella(85) = "64  ,  3.017,  2.775,  922.10 , 138.910, 302.83,  425.31,  1.329,   1.695,  2.1385,  1.9384,  67.984 , 22.756, 87.040 , 16.418, 3.7"
        Tabella(86) = "65  ,  3.081,  2.840,  914.38 , 143.380, 304.81,  425.05,  1.335,   1.693,  2.1809,  1.9914,  67.493 , 23.202, 85.497 , 16.580, 3.6"
        Tabella(87) = "66  ,  3.147,  2.906,  906.45 , 148.050, 306.81,  424.76,  1.340,   1.691,  2.2274,  2.0492,  67.003 , 23.674, 83.948 , 16.749, 3.5"
        Tabella(88) = "67  ,  3.213,  2.973,  898.27 , 152.930, 308.84,  424.43,  1.346,   1.689,  2.2788,  2.1122,  66.516 , 24.175, 82.392 , 16.927, 3.4"
        Tabella(89) = "68  ,  3.281,  3.041,  889.84 , 158.040, 310.90,  424.06,  1.352,   1.686,  2.3359,  2.1815,  66.031 , 24.708, 80.827 , 17.113, 3.4"
        Tabella(90) = "69  ,  3.349,  3.111,  881.12 , 163.390, 312.99,  423.65,  1.358,   1.684,  2.3996,  2.2578,  65.550 , 25.276, 79.249 , 17.310, 3.3"
        Tabella(91) = "70  ,  3.419,  3.182,  872.09 , 169.030, 315.12,  423.18,  1.364,   1.681,  2.4714,  2.3426,  65.074 , 25.884, 77.657 , 17.518, 3.3"

        ' RefrigNam is set before any range check, so it is filled in even when the call ends on
        ' an error.
        ARI.RefrigNam = "R407C"
        ' The two branches differ in which neighbouring row they use: TE+1 here, TE-1 in the Else
        ' branch. They also differ in where column 16 comes from and in how FreonDJ is formed.
        If ARI.HeatOrCool = 2 Then
            ' The lower TE bound is tested on the unrounded value, so a TE of -20.4 passes and
            ' rounds to row 1. The upper bound of 65 keeps the TE+5 row within the filled slots,
            ' since 65 + 5 + 21 = 91. TU must round to -20 through 70.
            If ARI.TE < -20 OrElse CInt(ARI.TE) > 65 OrElse CInt(ARI.TU) < -20 OrElse CInt(ARI.TU) > 70 Then
                ' Error 048: no table row is read. The same reset as in the other two error blocks
                ' zeroes the numeric outputs, marks PreMax and TempMax with ">>" and CatPed with
                ' "??", and clears ExtraPED.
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
            ' For TE = 0 and TU = 40, the rows read are Tabella(21), (22), (26) and (61). For TU,
            ' CInt rounds after 21 is added, and since CInt rounds halves to even, a TU of 0.5
            ' gives slot 22 rather than 21.
            Temp1 = Tabella(CInt(ARI.TE) + 21)
            Temp2 = Tabella(CInt(ARI.TE) + 1 + 21)
            data = Tabella(CInt(ARI.TE) + 5 + 21)
            Caract = Tabella(CInt(ARI.TU + 21))
            ' EnvelopDrop comes from the last column of the next row up. For TE = 0 it is 6.1,
            ' taken from the row for 1.
            Ltur = Val(Mid(Temp2, 129, 3))
            ARI.EnvelopDrop = Ltur
            Tx = ARI.TE
            pf = ARI.TU
            ' Val ignores the trailing spaces inside each fixed-width slice, so "9.429  " reads as
            ' 9.429.
            Vcg = Val(Mid(Temp1, 121, 6))
            Vcl = Val(Mid(Temp1, 112, 7))
            Cpf = Val(Mid(Temp1, 33, 7))
            Cg = Val(Mid(Temp1, 24, 7))
            Hxgc = Val(Mid(Temp1, 95, 7))
            Hlxc = Val(Mid(Temp1, 86, 6))
            Lambda = Val(Mid(Temp1, 77, 6))
            Hf = Val(Mid(Temp1, 42, 6))
            Hg = Val(Mid(Temp1, 51, 6))
            ' Tfx is the same column as Hf (position 42), but read at the TU row instead of the TE
            ' row. For TU = 40 it is 260.40.
            Tfx = Val(Mid(Caract, 42, 6))
            Pressx = Val(Mid(Temp1, 16, 6))
            Ps = Val(Mid(Temp2, 16, 6))
            ' These scalings assume the units of the table columns. If new rows are added in other
            ' units, these divisors must change with them.
            ARI.GasViscoPoise = Vcg / 100000
            ARI.ViscoPoise = Vcl / 100000
            ARI.GasDensity = Cpf / 1000 'gas density
            ARI.LiqDensity = Cg / 1000 'liquid density
            ARI.LiqHeatCapac = Lambda / 4.1868
            ARI.CpRefGas = Hlxc / 4.1868
            ARI.LiqConduct = Hxgc / 1000 * 0.86
            ' This is the change in column 3 from TE to TE+1, times 101.972. For TE = 0: (0.477 -
            ' 0.461) * 101.972 = 1.63.
            ARI.mH2oPerGrado = (Ps - Pressx) * 101.972 / 1

            ' Column 7 is larger than column 6 in every row, so EvapoDeltEnt is never zero, and
            ' the division on the next lines is defined. For TE = 0 and TU = 40: (409.51 - 200.00)
            ' / 4.1868 = 50.04, and FreonDJ = (409.51 - 260.40) / 4.1868 = 35.61.
            ARI.EvapoDeltEnt = (Hg - Hf) / 4.1868
            ARI.FreonDJ = (Hg - Tfx) / 4.1868
            ARI.GasOutFract = 1
            ' GasInFract is 1 minus the ratio of the two enthalpy spans. For the same example, 1 -
            ' 149.11 / 209.51 = 0.288. If TU were below TE, Tfx would fall under Hf and the result
            ' would exceed 1.
            ARI.GasInFract = ARI.GasOutFract - ARI.FreonDJ / ARI.EvapoDeltEnt
            ' When TU is within 5 degrees of FluidSaturTemp, the three values above are replaced
            ' with values built from AirUt2.DecP of Dati.Ricircolo, and GasInFract is forced to 0.
            If Abs(ARI.TU - ARI.FluidSaturTemp) < 5 Then
                pf = ARI.TU
                ARI.FreonDJ = ARI.EvapoDeltEnt / AirUt2.DecP(ARI.Dati.Ricircolo)
                ARI.GasInFract = 0
                ARI.GasOutFract = 1 / AirUt2.DecP(ARI.Dati.Ricircolo)
            End If
            ' This must run after the override above, since it uses its GasInFract. With
            ' EnvelopDrop 6.1 and GasInFract 0.288, the result is FluidSaturTemp - 6.1 * 0.712,
            ' which is FluidSaturTemp - 4.34. With GasInFract 0, the full 6.1 is subtracted.
            ARI.InletSaturTemp = ARI.FluidSaturTemp - ARI.EnvelopDrop * (1 - ARI.GasInFract)
            AriType.PressFreon = Pressx * 10
            ' PreMax comes from column 3 of the TE+5 row as (column 3 * 10 - 1) * 1.15. For TE = 0
            ' this is (5.47 - 1) * 1.15 = 5.14. For TE = 64 it is (31.11 - 1) * 1.15 = 34.63, and
            ' for TE = 63 it is 33.82.
            Stringa = CStr((Val(Mid(data, 16, 6)) * 10 - 1) * 1.15)
            ARI.PreMax = CStr(AirUt2.VirgP(Stringa))
            ' PsPrj is Val of the string that VirgP returned. A value above 34, which by the
            ' arithmetic above means a TE of 64 or 65, ends with error 084 and the same reset.
            AriType.PsPrj = Val(ARI.PreMax)
            If AriType.PsPrj > 34 Then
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
            ' The scan for TempMax starts from the temperature field of the data row, which is
            ' TE+5.
            Temsat = Val(Mid(data, 1, 4))
            ' Below 10, both design values are fixed at 10 and 22 and no scan is done. By the
            ' formula above, this happens for a TE up to 18, while TE = 19 gives 10.25.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "22"
                AriType.PsPrj = 10
                AriType.TsPrj = 22
            Else
                ' This loop walks up from the row after data until column 3 * 10 - 1 reaches
                ' PreMax, then steps back one. That leaves the highest row still below PreMax. For
                ' example, with TE = 19 and PreMax near 10.25, rows 25 to 28 give 9.2, 9.5, 9.8
                ' and 10.12. Row 29 gives 10.43 and ends the loop, so TempMax is 28. The loop also
                ' stops after the last row, leaving TempMax at 70 when no row reaches PreMax.
                Do
                    Temsat = Temsat + 1
                    Temp2 = Tabella(CInt(Temsat + 21))
                    ttp = Val(Mid(Temp2, 16, 6)) * 10 - 1
                Loop Until ttp >= Val(ARI.PreMax) OrElse Temsat > 70
                Temsat = Temsat - 1
                Stringa = CStr(Temsat)
                ARI.TempMax = CStr(AirUt2.VirgP(Stringa))
                AriType.TsPrj = Temsat
            End If
        Else
            ' This branch checks TU, and TE against the first row, since its rows come from TE and
            ' TE - 1.
            If ARI.TU > 70 Or CInt(ARI.TE) < -19 Then
                ' Error 048 for this branch. It is the same reset as in the cooling branch, made
                ' before any row is read.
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
            ' Here the neighbouring row is the one below TE. The lower bound of -19 keeps TE-1 at
            ' slot 1 or above.
            Temp1 = Tabella(CInt(ARI.TE) + 21)
            Temp2 = Tabella(CInt(ARI.TE) - 1 + 21)
            ' Unlike the cooling branch, EnvelopDrop comes from the TE row itself. For TE = 40 it
            ' is 4.9.
            Ltur = Val(Mid(Temp1, 129, 3))
            ARI.EnvelopDrop = Ltur
            Tx = ARI.TE
            Vcg = Val(Mid(Temp1, 121, 6))
            Vcl = Val(Mid(Temp1, 112, 7))
            Cpf = Val(Mid(Temp1, 33, 7))
            Cg = Val(Mid(Temp1, 24, 7))
            Hxgc = Val(Mid(Temp1, 95, 7))
            Hlxc = Val(Mid(Temp1, 86, 6))
            Lambda = Val(Mid(Temp1, 77, 6))
            Hf = Val(Mid(Temp1, 42, 6))
            Hg = Val(Mid(Temp1, 51, 6))
            ' Pressx and Ps are column 3 at TE and at TE-1. For TE = 40 they are 1.541 and 1.501.
            Pressx = Val(Mid(Temp1, 16, 6))
            Ps = Val(Mid(Temp2, 16, 6))
            ' PreMax here uses column 3 at TE itself, not TE+5. For TE = 40: (15.41 - 1) * 1.15 =
            ' 16.57.
            AriType.PressFreon = Pressx * 10
            data = CStr((AriType.PressFreon - 1) * 1.15)
            ARI.PreMax = CStr(AirUt2.VirgP(data))
            ARI.GasViscoPoise = Vcg / 100000
            ARI.ViscoPoise = Vcl / 100000
            ARI.GasDensity = Cpf / 1000 'gas density
            ARI.LiqDensity = Cg / 1000 'liquid density
            ARI.LiqHeatCapac = Lambda / 4.1868
            ARI.CpRefGas = Hlxc / 4.1868
            ARI.LiqConduct = Hxgc / 1000 * 0.86
            ' The difference runs from TE-1 up to TE, the opposite direction from the cooling
            ' branch. For TE = 40: (1.541 - 1.501) * 101.972 = 4.08.
            ARI.mH2oPerGrado = (Pressx - Ps) * 101.972 / 1
            ARI.EvapoDeltEnt = (Hg - Hf) / 4.1868
            ARI.FreonDJ = ARI.EvapoDeltEnt + (ARI.CpRefGas) * (ARI.TU - ARI.FluidSaturTemp)
            AriType.PressFreon = Pressx * 10
            data = CStr((AriType.PressFreon - 1) * 1.15)
            ARI.PreMax = CStr(AirUt2.VirgP(data))
            ' Using column 3 at TE, only a TE of 69 or 70 gives a value above 34. For example,
            ' (31.11 - 1) * 1.15 = 34.63.
            AriType.PsPrj = Val(ARI.PreMax)
            If AriType.PsPrj > 34 Then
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
            ' The scan starts from the TE row's own temperature, not TE+5.
            Temsat = Val(Mid(Temp1, 1, 4))
            ' With column 3 taken at TE, the fixed 10 and 22 apply for a TE up to 23, while TE =
            ' 24 gives (9.91 - 1) * 1.15 = 10.25.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "22"
                AriType.PsPrj = 10
                AriType.TsPrj = 22
            Else
                ' This is the same upward scan as in the cooling branch. For TE = 40 and PreMax
                ' read as 16.57, the row for 45 gives 16.54 and the row for 46 gives 16.99, which
                ' ends the loop. Past 70, the empty slot 92 reads as 0, so ttp is -1 and only the
                ' Temsat > 70 test ends the loop.
                Do
                    Temsat = Temsat + 1
                    Temp2 = Tabella(CInt(Temsat + 21))
                    ttp = Val(Mid(Temp2, 16, 6)) * 10 - 1
                Loop Until ttp >= Val(ARI.PreMax) OrElse Temsat > 70
                ' Stepping back leaves the last row whose value stayed below PreMax. In the
                ' example above this is 45, which becomes TempMax and TsPrj.
                Temsat = Temsat - 1
                data = CStr(Temsat)
                ARI.TempMax = CStr(AirUt2.VirgP(data))
                AriType.TsPrj = Temsat
            End If
        End If

    End Sub

End Class
