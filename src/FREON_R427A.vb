Imports System.Math
''' <summary>
''' Saturation table for R427A with one row per whole degree, plus the lookup that reads it.
''' </summary>
Public Class FREON_R427A
    ' R427A (R32/R125/R143a/R134a 15/25/10/50 mass %) saturation properties, one row per whole
    ' degree from -20 to 70 C, computed for this project with our own evaluator from published
    ' equations: multi-fluid Helmholtz mixture model of Lemmon & Jacobsen, JPCRD 33 (2004) 593,
    ' with the pure-fluid equations R32 Tillner-Roth & Yokozeki, JPCRD 26 (1997); R125 Lemmon &
    ' Jacobsen, JPCRD 34 (2005); R143a Lemmon & Jacobsen, JPCRD 29 (2000); R134a Tillner-Roth &
    ' Baehr, JPCRD 23 (1994). The R32/R143a pair, not covered by Lemmon & Jacobsen (2004) in the
    ' published coefficient set used, takes the reducing parameters of Bell & Lemmon, JCED 61
    ' (2016) 3752 (no departure function). Coefficients as published (also in CoolProp's
    ' MIT-licensed fluid files). Liquid columns are at the bubble point and vapour columns at the
    ' dew point, both with the bulk composition; IIR reference state (h = 200 kJ/kg, s = 1 kJ/kg K
    ' for the bubble-point liquid at 0 C). Transport: liquid viscosity Grunberg-Nissan (G=0),
    ' liquid conductivity Li (1976), vapour dilute viscosity Wilke (1950), vapour dilute
    ' conductivity Wassiljewa with Mason-Saxena (1958) (all as given in Poling, Prausnitz &
    ' O'Connell, The Properties of Gases and Liquids, 5th ed., 2001), components taken at the
    ' mixture temperature and reduced density, plus the component density (residual) terms and a
    ' simplified Olchowy-Sengers (1989) critical enhancement computed with the mixture equation of
    ' state. Component correlations: R32 Huber, Laesecke & Perkins (2003, extended corresponding
    ' states, propane reference, propane from Vogel et al. 1998 and Marsh et al. 2002); R125 Huber
    ' & Laesecke (2006) and Perkins & Huber (2006); R134a Huber et al. (2003) and Perkins et al.
    ' (2000); R143a Klein et al. (1997) and McLinden et al. (2000) (extended corresponding states,
    ' R134a reference).
    '
    ' Layout and logic are those of FREON_R407C.vb (the nearest sibling in kind and pressure
    ' level: an R32/R125/R134a-based zeotropic blend), with the 16-column row layout at the same
    ' character positions (numbers written to five significant digits as in FREON_R417A.vb): T,
    ' bubble P, dew P (MPa), liquid and vapour density (kg/m3), enthalpy (kJ/kg), entropy (kJ/kg
    ' K), cp (kJ/kg K), conductivity (mW/m K), viscosity (uPa s), glide (K). The glide column is
    ' the dew temperature minus the bubble temperature at the bubble pressure of the row, the same
    ' quantity as the R407C sibling's column. The design-pressure limit must let the TempMax
    ' search find a row with P*10 - 1 >= PreMax; the last row (70) reaches 3.0801 * 10 - 1 =
    ' 29.80, so the limit is 28: 34 (R407C) and 32 (R134a) are above it, so the next sibling
    ' limit, 28 (R417A), is used. The fixed TempMax for design pressures under 10 is 23, the last
    ' whole degree whose bubble pressure * 10 - 1 stays below 10 (the rule behind the siblings'
    ' 22, 29, 10 and 42).
    ''' <summary>
    ''' Fills ARI from the table rows for TE and TU. HeatOrCool = 2 takes the cooling branch, and
    ''' any other value takes the heating branch. On a range or pressure failure the method sets
    ''' ErCode, zeroes the outputs and returns early.
    ''' </summary>
    Public Shared Sub R427A_ThermCaract(ByRef ARI As AriType.Aridata)
        Dim Ps, Vcg, Vcl, Hxgc, Hlxc, Cg, Cpl, Tx, Lambda, Hev, Dhj As Single
        Dim Behavior, Caract, Temp1, Temp2, data As String
        Dim Cpf, pf, ppf, Hf, Hg, Ltur, Vlk, Gk, hfgx, Occh, Hfx, Pressx, Vgk, Hgx As Single
        Dim Tfx, Vfx, Vl As Single
        Dim Temsat, ttp As Single
        Dim Stringa As String
        Dim Tabella(150) As String

        ' Rows are fixed width, and every Mid offset below depends on that padding. Counting
        ' comma-separated columns from 1: column 1 (temperature) is at characters 1-4, 3 at 16, 4
        ' at 24, 5 at 33, 6 at 42, 7 at 51, 10 at 77, 11 at 86, 12 at 95, 14 at 112, 15 at 121 and
        ' 16 at 129. Row i holds temperature i - 21, so indices 1 to 91 cover -20 to 70 in
        ' one-degree steps. Higher indices stay empty.
        Tabella(1) = "-20 ,  0.2704, 0.2096, 1297.0,  9.6619 , 172.46,  388.39,  0.8961,  1.7604, 1.3489,  0.8522,  102.84,  10.286, 255.53,  10.336, 6.3"
        Tabella(2) = "-19 ,  0.2809, 0.2185, 1293.7,  10.051 , 173.81,  388.96,  0.9014,  1.7590, 1.3511,  0.8566,  102.34,  10.369, 252.34,  10.376, 6.3"
        Tabella(3) = "-18 ,  0.2918, 0.2276, 1290.4,  10.453 , 175.16,  389.52,  0.9067,  1.7577, 1.3533,  0.8611,  101.84,  10.453, 249.20,  10.416, 6.3"
        Tabella(4) = "-17 ,  0.3029, 0.2371, 1287.1,  10.867 , 176.52,  390.08,  0.9120,  1.7564, 1.3556,  0.8655,  101.34,  10.538, 246.10,  10.457, 6.2"
        Tabella(5) = "-16 ,  0.3144, 0.2468, 1283.7,  11.295 , 177.88,  390.63,  0.9173,  1.7552, 1.3580,  0.8701,  100.84,  10.623, 243.06,  10.497, 6.2"
        Tabella(6) = "-15 ,  0.3262, 0.2569, 1280.4,  11.735 , 179.24,  391.18,  0.9225,  1.7539, 1.3604,  0.8747,  100.34,  10.708, 240.06,  10.537, 6.2"
        Tabella(7) = "-14 ,  0.3384, 0.2672, 1277.0,  12.189 , 180.61,  391.73,  0.9278,  1.7527, 1.3629,  0.8793,  99.843,  10.794, 237.10,  10.578, 6.2"
        Tabella(8) = "-13 ,  0.3509, 0.2779, 1273.7,  12.657 , 181.98,  392.28,  0.9330,  1.7515, 1.3654,  0.8840,  99.346,  10.881, 234.20,  10.618, 6.1"
        Tabella(9) = "-12 ,  0.3637, 0.2889, 1270.3,  13.139 , 183.34,  392.83,  0.9382,  1.7503, 1.3680,  0.8887,  98.850,  10.969, 231.33,  10.659, 6.1"
        Tabella(10) = "-11 ,  0.3769, 0.3003, 1266.9,  13.635 , 184.72,  393.37,  0.9434,  1.7492, 1.3706,  0.8935,  98.354,  11.057, 228.51,  10.700, 6.1"
        Tabella(11) = "-10 ,  0.3904, 0.3120, 1263.4,  14.146 , 186.09,  393.91,  0.9486,  1.7480, 1.3733,  0.8984,  97.860,  11.146, 225.72,  10.741, 6.1"
        Tabella(12) = "-9  ,  0.4044, 0.3240, 1260.0,  14.673 , 187.47,  394.45,  0.9538,  1.7469, 1.3761,  0.9033,  97.365,  11.235, 222.98,  10.782, 6.0"
        Tabella(13) = "-8  ,  0.4187, 0.3364, 1256.5,  15.215 , 188.85,  394.98,  0.9590,  1.7458, 1.3789,  0.9083,  96.872,  11.326, 220.28,  10.823, 6.0"
        Tabella(14) = "-7  ,  0.4334, 0.3491, 1253.1,  15.773 , 190.23,  395.51,  0.9641,  1.7447, 1.3817,  0.9134,  96.379,  11.417, 217.61,  10.864, 6.0"
        Tabella(15) = "-6  ,  0.4484, 0.3622, 1249.6,  16.347 , 191.62,  396.04,  0.9693,  1.7436, 1.3847,  0.9185,  95.887,  11.509, 214.99,  10.905, 6.0"
        Tabella(16) = "-5  ,  0.4639, 0.3757, 1246.1,  16.937 , 193.01,  396.56,  0.9744,  1.7425, 1.3877,  0.9236,  95.395,  11.601, 212.40,  10.947, 5.9"
        Tabella(17) = "-4  ,  0.4797, 0.3896, 1242.5,  17.545 , 194.40,  397.08,  0.9796,  1.7414, 1.3908,  0.9289,  94.904,  11.695, 209.84,  10.989, 5.9"
        Tabella(18) = "-3  ,  0.4960, 0.4039, 1239.0,  18.170 , 195.80,  397.60,  0.9847,  1.7404, 1.3939,  0.9342,  94.414,  11.789, 207.32,  11.031, 5.9"
        Tabella(19) = "-2  ,  0.5127, 0.4185, 1235.4,  18.813 , 197.19,  398.12,  0.9898,  1.7394, 1.3971,  0.9396,  93.925,  11.884, 204.83,  11.073, 5.9"
        Tabella(20) = "-1  ,  0.5298, 0.4336, 1231.8,  19.474 , 198.60,  398.63,  0.9949,  1.7384, 1.4004,  0.9450,  93.436,  11.981, 202.38,  11.115, 5.8"
        Tabella(21) = "0   ,  0.5473, 0.4491, 1228.2,  20.154 , 200.00,  399.14,  1.0000,  1.7374, 1.4037,  0.9505,  92.947,  12.078, 199.96,  11.158, 5.8"
        Tabella(22) = "1   ,  0.5653, 0.4649, 1224.6,  20.853 , 201.41,  399.64,  1.0051,  1.7364, 1.4072,  0.9561,  92.459,  12.176, 197.57,  11.201, 5.8"
        Tabella(23) = "2   ,  0.5837, 0.4813, 1221.0,  21.571 , 202.82,  400.14,  1.0102,  1.7354, 1.4107,  0.9618,  91.972,  12.275, 195.21,  11.244, 5.8"
        Tabella(24) = "3   ,  0.6026, 0.4980, 1217.3,  22.309 , 204.23,  400.64,  1.0153,  1.7344, 1.4143,  0.9676,  91.486,  12.375, 192.88,  11.287, 5.7"
        Tabella(25) = "4   ,  0.6219, 0.5152, 1213.6,  23.068 , 205.65,  401.13,  1.0203,  1.7335, 1.4179,  0.9734,  91.000,  12.476, 190.58,  11.331, 5.7"
        Tabella(26) = "5   ,  0.6416, 0.5328, 1209.9,  23.848 , 207.07,  401.62,  1.0254,  1.7325, 1.4217,  0.9794,  90.514,  12.579, 188.30,  11.374, 5.7"
        Tabella(27) = "6   ,  0.6619, 0.5509, 1206.2,  24.649 , 208.50,  402.10,  1.0304,  1.7316, 1.4255,  0.9854,  90.029,  12.682, 186.06,  11.419, 5.6"
        Tabella(28) = "7   ,  0.6826, 0.5694, 1202.4,  25.473 , 209.93,  402.58,  1.0355,  1.7307, 1.4294,  0.9915,  89.544,  12.787, 183.84,  11.463, 5.6"
        Tabella(29) = "8   ,  0.7038, 0.5885, 1198.6,  26.319 , 211.36,  403.06,  1.0405,  1.7297, 1.4334,  0.9977,  89.060,  12.893, 181.65,  11.508, 5.6"
        Tabella(30) = "9   ,  0.7255, 0.6080, 1194.8,  27.187 , 212.80,  403.53,  1.0456,  1.7288, 1.4376,  1.0041,  88.577,  13.000, 179.49,  11.553, 5.6"
        Tabella(31) = "10  ,  0.7477, 0.6280, 1191.0,  28.080 , 214.24,  404.00,  1.0506,  1.7279, 1.4418,  1.0105,  88.094,  13.108, 177.35,  11.598, 5.5"
        Tabella(32) = "11  ,  0.7704, 0.6484, 1187.1,  28.997 , 215.68,  404.46,  1.0556,  1.7270, 1.4461,  1.0170,  87.611,  13.218, 175.23,  11.644, 5.5"
        Tabella(33) = "12  ,  0.7936, 0.6694, 1183.2,  29.938 , 217.13,  404.92,  1.0606,  1.7261, 1.4505,  1.0236,  87.129,  13.329, 173.14,  11.691, 5.5"
        Tabella(34) = "13  ,  0.8173, 0.6909, 1179.3,  30.905 , 218.59,  405.37,  1.0657,  1.7252, 1.4550,  1.0304,  86.647,  13.442, 171.07,  11.737, 5.4"
        Tabella(35) = "14  ,  0.8415, 0.7129, 1175.4,  31.898 , 220.04,  405.82,  1.0707,  1.7244, 1.4596,  1.0373,  86.165,  13.556, 169.03,  11.784, 5.4"
        Tabella(36) = "15  ,  0.8663, 0.7355, 1171.4,  32.918 , 221.51,  406.27,  1.0757,  1.7235, 1.4644,  1.0443,  85.684,  13.672, 167.01,  11.832, 5.4"
        Tabella(37) = "16  ,  0.8916, 0.7585, 1167.4,  33.966 , 222.97,  406.70,  1.0807,  1.7226, 1.4692,  1.0515,  85.203,  13.789, 165.01,  11.880, 5.4"
        Tabella(38) = "17  ,  0.9175, 0.7822, 1163.4,  35.041 , 224.44,  407.14,  1.0857,  1.7217, 1.4742,  1.0588,  84.723,  13.908, 163.03,  11.928, 5.3"
        Tabella(39) = "18  ,  0.9439, 0.8063, 1159.3,  36.145 , 225.92,  407.56,  1.0907,  1.7209, 1.4793,  1.0662,  84.243,  14.029, 161.07,  11.978, 5.3"
        Tabella(40) = "19  ,  0.9709, 0.8311, 1155.2,  37.279 , 227.40,  407.99,  1.0957,  1.7200, 1.4846,  1.0738,  83.763,  14.152, 159.13,  12.027, 5.3"
        Tabella(41) = "20  ,  0.9984, 0.8564, 1151.1,  38.444 , 228.88,  408.40,  1.1007,  1.7191, 1.4899,  1.0816,  83.283,  14.276, 157.21,  12.077, 5.2"
        Tabella(42) = "21  ,  1.0265, 0.8822, 1147.0,  39.639 , 230.37,  408.81,  1.1057,  1.7183, 1.4955,  1.0895,  82.804,  14.403, 155.31,  12.128, 5.2"
        Tabella(43) = "22  ,  1.0553, 0.9087, 1142.8,  40.867 , 231.87,  409.21,  1.1107,  1.7174, 1.5011,  1.0976,  82.325,  14.531, 153.43,  12.179, 5.2"
        Tabella(44) = "23  ,  1.0846, 0.9358, 1138.6,  42.128 , 233.37,  409.61,  1.1156,  1.7166, 1.5070,  1.1059,  81.846,  14.662, 151.57,  12.231, 5.1"
        Tabella(45) = "24  ,  1.1145, 0.9634, 1134.3,  43.422 , 234.87,  410.00,  1.1206,  1.7157, 1.5130,  1.1144,  81.367,  14.795, 149.72,  12.284, 5.1"
        Tabella(46) = "25  ,  1.1450, 0.9917, 1130.0,  44.752 , 236.38,  410.39,  1.1256,  1.7148, 1.5191,  1.1232,  80.888,  14.930, 147.90,  12.338, 5.1"
        Tabella(47) = "26  ,  1.1761, 1.0206, 1125.7,  46.117 , 237.90,  410.77,  1.1306,  1.7140, 1.5255,  1.1321,  80.410,  15.067, 146.08,  12.392, 5.0"
        Tabella(48) = "27  ,  1.2079, 1.0502, 1121.3,  47.519 , 239.42,  411.14,  1.1356,  1.7131, 1.5320,  1.1413,  79.932,  15.207, 144.29,  12.447, 5.0"
        Tabella(49) = "28  ,  1.2403, 1.0804, 1116.9,  48.959 , 240.95,  411.50,  1.1406,  1.7122, 1.5387,  1.1507,  79.453,  15.350, 142.51,  12.503, 5.0"
        Tabella(50) = "29  ,  1.2733, 1.1112, 1112.4,  50.438 , 242.48,  411.86,  1.1456,  1.7114, 1.5456,  1.1603,  78.975,  15.495, 140.75,  12.560, 4.9"
        Tabella(51) = "30  ,  1.3070, 1.1427, 1107.9,  51.957 , 244.02,  412.21,  1.1505,  1.7105, 1.5528,  1.1703,  78.497,  15.643, 139.00,  12.617, 4.9"
        Tabella(52) = "31  ,  1.3413, 1.1748, 1103.4,  53.518 , 245.57,  412.55,  1.1555,  1.7096, 1.5601,  1.1805,  78.019,  15.794, 137.27,  12.676, 4.9"
        Tabella(53) = "32  ,  1.3763, 1.2077, 1098.8,  55.122 , 247.12,  412.88,  1.1605,  1.7087, 1.5677,  1.1911,  77.541,  15.948, 135.55,  12.735, 4.8"
        Tabella(54) = "33  ,  1.4120, 1.2412, 1094.2,  56.770 , 248.68,  413.20,  1.1655,  1.7078, 1.5756,  1.2019,  77.062,  16.105, 133.84,  12.796, 4.8"
        Tabella(55) = "34  ,  1.4483, 1.2755, 1089.5,  58.463 , 250.25,  413.52,  1.1705,  1.7069, 1.5837,  1.2131,  76.584,  16.266, 132.15,  12.858, 4.8"
        Tabella(56) = "35  ,  1.4853, 1.3104, 1084.8,  60.203 , 251.82,  413.83,  1.1755,  1.7060, 1.5921,  1.2247,  76.106,  16.430, 130.47,  12.921, 4.7"
        Tabella(57) = "36  ,  1.5231, 1.3461, 1080.0,  61.992 , 253.40,  414.12,  1.1805,  1.7050, 1.6008,  1.2366,  75.627,  16.598, 128.80,  12.985, 4.7"
        Tabella(58) = "37  ,  1.5615, 1.3825, 1075.1,  63.831 , 254.99,  414.41,  1.1855,  1.7041, 1.6097,  1.2490,  75.148,  16.770, 127.15,  13.050, 4.6"
        Tabella(59) = "38  ,  1.6006, 1.4196, 1070.3,  65.722 , 256.58,  414.69,  1.1905,  1.7032, 1.6190,  1.2618,  74.670,  16.946, 125.50,  13.117, 4.6"
        Tabella(60) = "39  ,  1.6405, 1.4575, 1065.3,  67.666 , 258.18,  414.96,  1.1956,  1.7022, 1.6287,  1.2750,  74.190,  17.127, 123.87,  13.186, 4.6"
        Tabella(61) = "40  ,  1.6811, 1.4962, 1060.3,  69.667 , 259.79,  415.22,  1.2006,  1.7012, 1.6387,  1.2887,  73.711,  17.312, 122.25,  13.255, 4.5"
        Tabella(62) = "41  ,  1.7225, 1.5357, 1055.2,  71.725 , 261.41,  415.47,  1.2056,  1.7002, 1.6491,  1.3029,  73.231,  17.501, 120.64,  13.327, 4.5"
        Tabella(63) = "42  ,  1.7645, 1.5759, 1050.1,  73.842 , 263.04,  415.70,  1.2107,  1.6992, 1.6599,  1.3177,  72.751,  17.696, 119.04,  13.400, 4.4"
        Tabella(64) = "43  ,  1.8074, 1.6169, 1044.9,  76.022 , 264.67,  415.93,  1.2157,  1.6982, 1.6712,  1.3331,  72.271,  17.896, 117.45,  13.474, 4.4"
        Tabella(65) = "44  ,  1.8510, 1.6588, 1039.7,  78.266 , 266.32,  416.14,  1.2208,  1.6972, 1.6829,  1.3491,  71.790,  18.102, 115.87,  13.551, 4.4"
        Tabella(66) = "45  ,  1.8954, 1.7014, 1034.3,  80.577 , 267.97,  416.34,  1.2259,  1.6961, 1.6952,  1.3658,  71.309,  18.313, 114.29,  13.629, 4.3"
        Tabella(67) = "46  ,  1.9405, 1.7449, 1028.9,  82.958 , 269.64,  416.53,  1.2309,  1.6950, 1.7080,  1.3832,  70.828,  18.531, 112.73,  13.710, 4.3"
        Tabella(68) = "47  ,  1.9865, 1.7893, 1023.4,  85.412 , 271.31,  416.70,  1.2360,  1.6939, 1.7214,  1.4013,  70.346,  18.756, 111.17,  13.793, 4.2"
        Tabella(69) = "48  ,  2.0333, 1.8345, 1017.9,  87.941 , 272.99,  416.87,  1.2411,  1.6928, 1.7354,  1.4204,  69.863,  18.987, 109.62,  13.878, 4.2"
        Tabella(70) = "49  ,  2.0808, 1.8806, 1012.2,  90.549 , 274.69,  417.01,  1.2463,  1.6916, 1.7501,  1.4403,  69.380,  19.227, 108.08,  13.966, 4.1"
        Tabella(71) = "50  ,  2.1292, 1.9276, 1006.5,  93.240 , 276.39,  417.14,  1.2514,  1.6905, 1.7656,  1.4611,  68.897,  19.474, 106.54,  14.056, 4.1"
        Tabella(72) = "51  ,  2.1785, 1.9755, 1000.7,  96.017 , 278.11,  417.26,  1.2566,  1.6893, 1.7818,  1.4831,  68.412,  19.729, 105.01,  14.149, 4.0"
        Tabella(73) = "52  ,  2.2285, 2.0243, 994.76,  98.885 , 279.84,  417.36,  1.2617,  1.6880, 1.7990,  1.5062,  67.928,  19.994, 103.48,  14.245, 4.0"
        Tabella(74) = "53  ,  2.2794, 2.0740, 988.75,  101.85 , 281.58,  417.44,  1.2669,  1.6867, 1.8171,  1.5305,  67.442,  20.268, 101.96,  14.344, 3.9"
        Tabella(75) = "54  ,  2.3312, 2.1247, 982.62,  104.91 , 283.33,  417.50,  1.2721,  1.6854, 1.8362,  1.5562,  66.956,  20.553, 100.44,  14.446, 3.9"
        Tabella(76) = "55  ,  2.3839, 2.1764, 976.39,  108.08 , 285.10,  417.55,  1.2774,  1.6841, 1.8565,  1.5833,  66.469,  20.848, 98.922,  14.552, 3.8"
        Tabella(77) = "56  ,  2.4374, 2.2290, 970.04,  111.35 , 286.88,  417.57,  1.2826,  1.6827, 1.8781,  1.6121,  65.982,  21.156, 97.409,  14.662, 3.8"
        Tabella(78) = "57  ,  2.4918, 2.2826, 963.57,  114.75 , 288.68,  417.57,  1.2879,  1.6813, 1.9011,  1.6427,  65.494,  21.476, 95.898,  14.776, 3.7"
        Tabella(79) = "58  ,  2.5471, 2.3373, 956.96,  118.26 , 290.49,  417.55,  1.2932,  1.6798, 1.9257,  1.6753,  65.006,  21.810, 94.387,  14.894, 3.7"
        Tabella(80) = "59  ,  2.6033, 2.3930, 950.22,  121.91 , 292.32,  417.51,  1.2985,  1.6783, 1.9521,  1.7100,  64.516,  22.158, 92.876,  15.017, 3.6"
        Tabella(81) = "60  ,  2.6605, 2.4497, 943.33,  125.70 , 294.17,  417.44,  1.3039,  1.6767, 1.9804,  1.7472,  64.027,  22.523, 91.365,  15.145, 3.6"
        Tabella(82) = "61  ,  2.7186, 2.5075, 936.28,  129.63 , 296.04,  417.35,  1.3093,  1.6751, 2.0109,  1.7872,  63.537,  22.904, 89.851,  15.279, 3.5"
        Tabella(83) = "62  ,  2.7776, 2.5664, 929.06,  133.72 , 297.93,  417.23,  1.3148,  1.6734, 2.0439,  1.8301,  63.047,  23.305, 88.334,  15.419, 3.4"
        Tabella(84) = "63  ,  2.8376, 2.6264, 921.67,  137.98 , 299.83,  417.08,  1.3203,  1.6716, 2.0798,  1.8766,  62.557,  23.725, 86.813,  15.565, 3.4"
        Tabella(85) = "64  ,  2.8985, 2.6876, 914.07,  142.42 , 301.76,  416.89,  1.3258,  1.6698, 2.1189,  1.9269,  62.068,  24.168, 85.285,  15.718, 3.3"
        Tabella(86) = "65  ,  2.9605, 2.7499, 906.27,  147.05 , 303.72,  416.68,  1.3314,  1.6678, 2.1618,  1.9816,  61.579,  24.635, 83.750,  15.879, 3.2"
        Tabella(87) = "66  ,  3.0234, 2.8135, 898.23,  151.89 , 305.70,  416.42,  1.3370,  1.6658, 2.2091,  2.0415,  61.091,  25.128, 82.206,  16.048, 3.2"
        Tabella(88) = "67  ,  3.0873, 2.8782, 889.95,  156.96 , 307.71,  416.13,  1.3427,  1.6637, 2.2614,  2.1072,  60.605,  25.651, 80.651,  16.227, 3.1"
        Tabella(89) = "68  ,  3.1522, 2.9442, 881.39,  162.28 , 309.75,  415.79,  1.3485,  1.6615, 2.3197,  2.1797,  60.122,  26.207, 79.082,  16.416, 3.0"
        Tabella(90) = "69  ,  3.2182, 3.0115, 872.53,  167.87 , 311.83,  415.40,  1.3544,  1.6592, 2.3852,  2.2602,  59.643,  26.798, 77.497,  16.617, 3.0"
        Tabella(91) = "70  ,  3.2851, 3.0801, 863.33,  173.76 , 313.94,  414.96,  1.3603,  1.6567, 2.4592,  2.3502,  59.170,  27.431, 75.893,  16.831, 2.9"

        ARI.RefrigNam = "R427A"
        If ARI.HeatOrCool = 2 Then
            If ARI.TE < -20 Or CInt(ARI.TE) > 65 Or CInt(ARI.TU) < -20 Or CInt(ARI.TU) > 70 Then
                ' Code 048 means the temperature is outside the table. Every output is zeroed, the
                ' limits show ">>" and CatPed shows "??". ErCode is only set on failure, so a
                ' successful call leaves any earlier code in place.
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
            ' Rows are chosen by CInt, which rounds to the nearest whole degree (halves to even),
            ' with no interpolation. Temp2 is one degree up and data five degrees up, so TE is
            ' checked above to lie between -20 and 65 for all three rows to exist.
            Temp1 = Tabella(CInt(ARI.TE) + 21)
            Temp2 = Tabella(CInt(ARI.TE) + 1 + 21)
            data = Tabella(CInt(ARI.TE) + 5 + 21)
            ' Caract is the row at TU. Only its column 6 is used, and only to feed FreonDJ.
            Caract = Tabella(CInt(ARI.TU + 21))
            Ltur = Val(Mid(Temp2, 129, 3))
            ARI.EnvelopDrop = Ltur
            Tx = ARI.TE
            pf = ARI.TU
            Vcg = Val(Mid(Temp1, 121, 6))
            Vcl = Val(Mid(Temp1, 112, 7))
            Cpf = Val(Mid(Temp1, 33, 7))
            Cg = Val(Mid(Temp1, 24, 7))
            Hxgc = Val(Mid(Temp1, 95, 7))
            Hlxc = Val(Mid(Temp1, 86, 6))
            Lambda = Val(Mid(Temp1, 77, 6))
            Hf = Val(Mid(Temp1, 42, 6))
            Hg = Val(Mid(Temp1, 51, 6))
            Tfx = Val(Mid(Caract, 42, 6))
            Pressx = Val(Mid(Temp1, 16, 6))
            Ps = Val(Mid(Temp2, 16, 6))
            ARI.GasViscoPoise = Vcg / 100000
            ARI.ViscoPoise = Vcl / 100000
            ARI.GasDensity = Cpf / 1000 'gas density
            ARI.LiqDensity = Cg / 1000 'liquid density
            ARI.LiqHeatCapac = Lambda / 4.1868
            ARI.CpRefGas = Hlxc / 4.1868
            ' 0.86 is the watt-to-kcal/h factor, applied to column 12 after dividing it by 1000.
            ARI.LiqConduct = Hxgc / 1000 * 0.86
            ' This is a forward difference over one degree. At TE = 0, (0.4649 - 0.4491) * 101.972 = 1.61.
            ARI.mH2oPerGrado = (Ps - Pressx) * 101.972 / 1

            ' 4.1868 is the kJ-to-kcal factor, also applied to LiqHeatCapac and CpRefGas. At TE = 0,
            ' (399.14 - 200.00) / 4.1868 = 47.56.
            ARI.EvapoDeltEnt = (Hg - Hf) / 4.1868
            ARI.FreonDJ = (Hg - Tfx) / 4.1868
            ARI.GasOutFract = 1
            ' The inlet fraction is what is left after taking the enthalpy from the TU liquid row up to
            ' saturated vapour at TE. At TE = 0 and TU = 40, FreonDJ = 139.35 / 4.1868 = 33.28 and
            ' GasInFract = 1 - 139.35 / 199.14 = 0.300.
            ARI.GasInFract = ARI.GasOutFract - ARI.FreonDJ / ARI.EvapoDeltEnt
            ' When TU is within 5 degrees of FluidSaturTemp, the liquid-row result is replaced.
            ' The inlet fraction becomes 0, and FreonDJ and GasOutFract are both divided by the
            ' same AirUt2.DecP value.
            If Abs(ARI.TU - ARI.FluidSaturTemp) < 5 Then
                pf = ARI.TU
                ARI.FreonDJ = ARI.EvapoDeltEnt / AirUt2.DecP(ARI.Dati.Ricircolo)
                ARI.GasInFract = 0
                ARI.GasOutFract = 1 / AirUt2.DecP(ARI.Dati.Ricircolo)
            End If
            ' This must come after the override above so it uses the final GasInFract. At TE = 0, column
            ' 16 of the 1-degree row is 5.8, and a GasInFract of 0.300 gives FluidSaturTemp - 4.06.
            ARI.InletSaturTemp = ARI.FluidSaturTemp - ARI.EnvelopDrop * (1 - ARI.GasInFract)
            ' This is written to AriType rather than to ARI, so the value is shared instead of
            ' held per record. PsPrj and TsPrj work the same way.
            AriType.PressFreon = Pressx * 10
            ' Design pressure is taken five degrees above TE as (column 3 * 10 - 1) * 1.15. At TE = 0, the
            ' 5-degree row gives (5.328 - 1) * 1.15 = 4.98.
            Stringa = CStr((Val(Mid(data, 16, 6)) * 10 - 1) * 1.15)
            ARI.PreMax = CStr(AirUt2.VirgP(Stringa))
            AriType.PsPrj = Val(ARI.PreMax)
            ' The limit of 28 is passed once column 3 exceeds about 2.535. In cooling that happens when
            ' the data row is 62 or more, which means TE is 57 or more.
            If AriType.PsPrj > 28 Then
                ' Code 084 means the design pressure is over 28. This reset leaves GasInFract and
                ' InletSaturTemp as computed above.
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
            Temsat = Val(Mid(data, 1, 4))
            ' Below 10, the limits are fixed at 10 and 23 instead of being looked up.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "23"
                AriType.PsPrj = 10
                AriType.TsPrj = 23
            Else
                ' This loop walks up from the row after data until column 3 * 10 - 1 reaches PreMax, then
                ' steps back one. That leaves the highest row still below PreMax. For example, with TE = 20
                ' and PreMax near 10.25, rows 26 to 29 give 9.21, 9.50, 9.80, 10.11. Row 30 gives 10.43 and
                ' ends the loop, so TempMax is 29. The loop has no bound of its own and needs a row at or
                ' above PreMax.
                Do
                    Temsat = Temsat + 1
                    Temp2 = Tabella(CInt(Temsat + 21))
                    ttp = Val(Mid(Temp2, 16, 6)) * 10 - 1
                Loop Until ttp >= Val(ARI.PreMax)
                Temsat = Temsat - 1
                Stringa = CStr(Temsat)
                ARI.TempMax = CStr(AirUt2.VirgP(Stringa))
                AriType.TsPrj = Temsat
            End If
        Else
            ' This branch checks TU, and TE against the first row, since its rows come from TE and
            ' TE - 1.
            If ARI.TU > 70 Or CInt(ARI.TE) < -19 Then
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
            Temp1 = Tabella(CInt(ARI.TE) + 21)
            ' Temp2 here is one degree below TE, so mH2oPerGrado is a backward difference.
            Temp2 = Tabella(CInt(ARI.TE) - 1 + 21)
            ' In heating the last column comes from the TE row itself, while cooling takes it from
            ' the row one degree above.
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
            Pressx = Val(Mid(Temp1, 16, 6))
            Ps = Val(Mid(Temp2, 16, 6))
            AriType.PressFreon = Pressx * 10
            ' In heating, design pressure uses the TE row itself instead of the row five degrees
            ' up.
            data = CStr((AriType.PressFreon - 1) * 1.15)
            ARI.PreMax = CStr(AirUt2.VirgP(data))
            ARI.GasViscoPoise = Vcg / 100000
            ARI.ViscoPoise = Vcl / 100000
            ARI.GasDensity = Cpf / 1000 'gas density
            ARI.LiqDensity = Cg / 1000 'liquid density
            ARI.LiqHeatCapac = Lambda / 4.1868
            ARI.CpRefGas = Hlxc / 4.1868
            ARI.LiqConduct = Hxgc / 1000 * 0.86
            ARI.mH2oPerGrado = (Pressx - Ps) * 101.972 / 1
            ARI.EvapoDeltEnt = (Hg - Hf) / 4.1868
            ' This is the latent duty plus gas superheat from FluidSaturTemp up to TU. At TE = 40 with TU
            ' - FluidSaturTemp = 20, it is 155.43 / 4.1868 + (1.2887 / 4.1868) * 20 = 37.12 + 6.16 =
            ' 43.28.
            ARI.FreonDJ = ARI.EvapoDeltEnt + (ARI.CpRefGas) * (ARI.TU - ARI.FluidSaturTemp)
            AriType.PressFreon = Pressx * 10
            data = CStr((AriType.PressFreon - 1) * 1.15)
            ARI.PreMax = CStr(AirUt2.VirgP(data))
            AriType.PsPrj = Val(ARI.PreMax)
            ' In heating, the limit of 28 is passed from TE = 62 upward.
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
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If
            ' The search here starts from the TE row, not from five degrees above it.
            Temsat = Val(Mid(Temp1, 1, 4))
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "23"
                AriType.PsPrj = 10
                AriType.TsPrj = 23
            Else
                Do
                    Temsat = Temsat + 1
                    Temp2 = Tabella(CInt(Temsat + 21))
                    ttp = Val(Mid(Temp2, 16, 6)) * 10 - 1
                Loop Until ttp >= Val(ARI.PreMax)
                Temsat = Temsat - 1
                data = CStr(Temsat)
                ARI.TempMax = CStr(AirUt2.VirgP(data))
                AriType.TsPrj = Temsat
            End If
        End If

    End Sub

End Class
