Imports System.Math
''' <summary>
''' The single shared method fills ARI from TestoTabella, one text row per whole degree from -20 to
''' 70. HeatOrCool = 2 takes the first branch and any other value takes the heating branch. Every
''' exit with an error zeroes the outputs and sets PreMax and TempMax to "&gt;&gt;" and CatPed to
''' "??".
''' </summary>
Public Class FREON_R404A
    ' R404A (R125/R143a/R134a 44/52/4 mass %) saturation properties, one row per whole degree from
    ' -20 to 70 C, computed for this project with our own evaluator from published equations:
    ' multi-fluid Helmholtz mixture model of Lemmon & Jacobsen, JPCRD 33 (2004) 593, with the
    ' pure-fluid equations R125 Lemmon & Jacobsen, JPCRD 34 (2005); R143a Lemmon & Jacobsen, JPCRD
    ' 29 (2000); R134a Tillner-Roth & Baehr, JPCRD 23 (1994). Coefficients as published (also in
    ' CoolProp's MIT-licensed fluid files). Liquid columns are at the bubble point and vapour
    ' columns at the dew point, both with the bulk composition; IIR reference state (h = 200
    ' kJ/kg, s = 1 kJ/kg K for the bubble-point liquid at 0 C). Transport: liquid viscosity
    ' Grunberg-Nissan (G=0), liquid conductivity Li (1976), vapour dilute viscosity Wilke (1950),
    ' vapour dilute conductivity Wassiljewa with Mason-Saxena (1958) (all as given in Poling,
    ' Prausnitz & O'Connell, The Properties of Gases and Liquids, 5th ed., 2001), components taken
    ' at the mixture temperature and reduced density, plus the component density (residual) terms
    ' and a simplified Olchowy-Sengers (1989) critical enhancement computed with the mixture
    ' equation of state. Component correlations: R125 Huber & Laesecke (2006) and Perkins & Huber
    ' (2006); R134a Huber et al. (2003) and Perkins et al. (2000); R143a Klein et al. (1997) and McLinden et al. (2000) (extended
    ' corresponding states, R134a reference). Cross-check: the pseudo-pure equation of Lemmon, IJT
    ' 24 (2003) 991 (with its bubble- and dew-point equations) agrees with these pressures within
    ' 0.3 % and with the densities within 0.2 % up to 60 C.
    '
    ' Layout, logic and columns are those of FREON_R410A.vb, the nearest sibling in kind
    ' (near-azeotropic blend): T, bubble P, dew P (MPa), liquid and vapour density (kg/m3),
    ' enthalpy (kJ/kg), entropy (kJ/kg K), cp (kJ/kg K), conductivity (mW/m K), viscosity (uPa s).
    ' The design-pressure limit is 34 (the R407C sibling's) instead of R410A's 47: the TempMax
    ' search needs a row with P*10 - 1 >= PreMax, and the last row (70) only reaches 3.5724 * 10 -
    ' 1 = 34.72, so 47 would let the search run off the table; 34 is the highest sibling limit
    ' below 34.72. The fixed TempMax for design pressures under 10 is 20, the last whole degree
    ' whose bubble pressure * 10 - 1 stays below 10 (the same rule that gives the siblings' 10,
    ' 22, 29 and 42).
    Public Shared Sub R404A_ThermCaract(ByRef ARI As AriType.Aridata)
        '-------------------------------------------------------------------
        Dim Vliq As Single
        Dim Condlqd As Single
        Dim Entaliq As Single
        Dim CpVap As Single
        Dim Entavap As Single 'Entalpia gas saturo a Tf
        Dim EntaGas2 As Single 'Entalpia gas sovrariscaldato
        Dim DensGas As Single
        Dim DensLiq As Single
        Dim ViscGas As Single
        Dim ViscLiq As Single
        Dim TempRiga As String
        Dim TempRiga1 As String
        Dim TempRiga2 As String
        Dim TempRiga3 As String
        Dim TempEnt As Single
        Dim TempUsc As Single
        Dim TempSat As Single
        Dim PreSat As Single
        Dim RifTE As Single
        Dim PresStr As String
        Dim TestoTabella(150) As String
        Dim PresSat As Single
        Dim PressSup2 As Single
        ' -------------------------------------------------------------
        TestoTabella(1) = "-20  ,0.30635, 0.29941, 1221.5, 15.364,   172.79, 355.47, 0.89754, 1.6202, 1.3273, 0.89054, 85.923, 11.057,  209.43, 10.072"
        ' Values are read by fixed character position, so every row must keep the layout of row 1.
        ' Short values are padded with spaces to keep the commas in place. Rows must also stay in
        ' ascending 1-degree order, because the row index is worked out from the temperature.
        TestoTabella(2) = "-19  ,0.31798, 0.31090, 1218.2, 15.934,   174.12, 356.03, 0.90275, 1.6196, 1.3300, 0.89537, 85.487, 11.143,  207.13, 10.111"
        TestoTabella(3) = "-18  ,0.32994, 0.32272, 1214.8, 16.520,   175.45, 356.58, 0.90795, 1.6189, 1.3327, 0.90027, 85.051, 11.230,  204.86, 10.150"
        TestoTabella(4) = "-17  ,0.34224, 0.33488, 1211.4, 17.123,   176.79, 357.14, 0.91314, 1.6182, 1.3355, 0.90522, 84.617, 11.318,  202.62, 10.190"
        TestoTabella(5) = "-16  ,0.35488, 0.34738, 1207.9, 17.744,   178.13, 357.69, 0.91832, 1.6176, 1.3384, 0.91024, 84.184, 11.406,  200.41, 10.230"
        TestoTabella(6) = "-15  ,0.36788, 0.36023, 1204.5, 18.383,   179.47, 358.24, 0.92349, 1.6170, 1.3413, 0.91532, 83.751, 11.496,  198.22, 10.270"
        TestoTabella(7) = "-14  ,0.38124, 0.37344, 1201.0, 19.040,   180.82, 358.79, 0.92865, 1.6164, 1.3443, 0.92047, 83.320, 11.586,  196.05, 10.310"
        TestoTabella(8) = "-13  ,0.39496, 0.38701, 1197.5, 19.715,   182.17, 359.33, 0.93380, 1.6158, 1.3474, 0.92569, 82.889, 11.676,  193.92, 10.351"
        TestoTabella(9) = "-12  ,0.40905, 0.40096, 1194.0, 20.410,   183.52, 359.88, 0.93894, 1.6152, 1.3506, 0.93098, 82.459, 11.768,  191.80, 10.392"
        TestoTabella(10) = "-11  ,0.42352, 0.41528, 1190.5, 21.124,   184.87, 360.41, 0.94407, 1.6146, 1.3538, 0.93634, 82.030, 11.860,  189.71, 10.433"
        TestoTabella(11) = "-10  ,0.43837, 0.42998, 1186.9, 21.859,   186.23, 360.95, 0.94919, 1.6140, 1.3571, 0.94178, 81.602, 11.954,  187.64, 10.475"
        TestoTabella(12) = "-9   ,0.45361, 0.44508, 1183.4, 22.614,   187.59, 361.48, 0.95430, 1.6135, 1.3605, 0.94729, 81.175, 12.048,  185.60, 10.517"
        TestoTabella(13) = "-8   ,0.46925, 0.46057, 1179.8, 23.390,   188.96, 362.01, 0.95941, 1.6129, 1.3639, 0.95288, 80.749, 12.143,  183.58, 10.559"
        TestoTabella(14) = "-7   ,0.48530, 0.47646, 1176.2, 24.187,   190.32, 362.54, 0.96451, 1.6124, 1.3674, 0.95855, 80.324, 12.239,  181.57, 10.602"
        TestoTabella(15) = "-6   ,0.50175, 0.49276, 1172.5, 25.007,   191.69, 363.06, 0.96960, 1.6119, 1.3711, 0.96431, 79.899, 12.336,  179.59, 10.645"
        TestoTabella(16) = "-5   ,0.51862, 0.50949, 1168.9, 25.849,   193.07, 363.58, 0.97468, 1.6113, 1.3748, 0.97016, 79.475, 12.434,  177.63, 10.689"
        TestoTabella(17) = "-4   ,0.53591, 0.52663, 1165.2, 26.714,   194.45, 364.10, 0.97976, 1.6108, 1.3785, 0.97609, 79.052, 12.533,  175.69, 10.733"
        TestoTabella(18) = "-3   ,0.55364, 0.54420, 1161.5, 27.604,   195.83, 364.61, 0.98483, 1.6103, 1.3824, 0.98213, 78.630, 12.634,  173.77, 10.777"
        TestoTabella(19) = "-2   ,0.57180, 0.56222, 1157.8, 28.517,   197.22, 365.11, 0.98989, 1.6098, 1.3864, 0.98826, 78.209, 12.735,  171.87, 10.822"
        TestoTabella(20) = "-1   ,0.59041, 0.58067, 1154.0, 29.455,   198.61, 365.62, 0.99495, 1.6093, 1.3904, 0.99450, 77.788, 12.838,  169.99, 10.868"
        TestoTabella(21) = "0    ,0.60947, 0.59958, 1150.2, 30.419,   200.00, 366.12, 1.0000 , 1.6089, 1.3946, 1.0008 , 77.368, 12.941,  168.12, 10.913"
        TestoTabella(22) = "1    ,0.62898, 0.61895, 1146.4, 31.410,   201.40, 366.61, 1.0050 , 1.6084, 1.3988, 1.0073 , 76.949, 13.046,  166.28, 10.960"
        TestoTabella(23) = "2    ,0.64897, 0.63878, 1142.6, 32.427,   202.80, 367.11, 1.0101 , 1.6079, 1.4032, 1.0139 , 76.531, 13.153,  164.45, 11.007"
        TestoTabella(24) = "3    ,0.66942, 0.65908, 1138.7, 33.471,   204.21, 367.59, 1.0151 , 1.6074, 1.4077, 1.0206 , 76.113, 13.261,  162.63, 11.054"
        TestoTabella(25) = "4    ,0.69036, 0.67987, 1134.8, 34.544,   205.62, 368.07, 1.0202 , 1.6070, 1.4122, 1.0275 , 75.696, 13.370,  160.83, 11.103"
        TestoTabella(26) = "5    ,0.71178, 0.70114, 1130.9, 35.646,   207.03, 368.55, 1.0252 , 1.6065, 1.4169, 1.0344 , 75.280, 13.481,  159.05, 11.151"
        TestoTabella(27) = "6    ,0.73370, 0.72291, 1127.0, 36.778,   208.45, 369.02, 1.0302 , 1.6060, 1.4217, 1.0416 , 74.864, 13.593,  157.29, 11.201"
        TestoTabella(28) = "7    ,0.75612, 0.74518, 1123.0, 37.941,   209.87, 369.49, 1.0352 , 1.6056, 1.4267, 1.0489 , 74.449, 13.707,  155.53, 11.251"
        TestoTabella(29) = "8    ,0.77904, 0.76796, 1119.0, 39.135,   211.30, 369.95, 1.0402 , 1.6051, 1.4317, 1.0564 , 74.034, 13.822,  153.80, 11.302"
        TestoTabella(30) = "9    ,0.80249, 0.79126, 1114.9, 40.361,   212.73, 370.41, 1.0453 , 1.6047, 1.4369, 1.0640 , 73.620, 13.940,  152.07, 11.353"
        TestoTabella(31) = "10   ,0.82646, 0.81508, 1110.8, 41.620,   214.17, 370.86, 1.0503 , 1.6042, 1.4423, 1.0718 , 73.207, 14.059,  150.37, 11.406"
        TestoTabella(32) = "11   ,0.85096, 0.83943, 1106.7, 42.914,   215.61, 371.31, 1.0553 , 1.6038, 1.4478, 1.0799 , 72.794, 14.180,  148.67, 11.459"
        TestoTabella(33) = "12   ,0.87600, 0.86433, 1102.6, 44.243,   217.06, 371.75, 1.0603 , 1.6033, 1.4534, 1.0881 , 72.382, 14.303,  146.99, 11.513"
        TestoTabella(34) = "13   ,0.90158, 0.88977, 1098.4, 45.608,   218.52, 372.18, 1.0653 , 1.6028, 1.4592, 1.0966 , 71.970, 14.429,  145.32, 11.568"
        TestoTabella(35) = "14   ,0.92772, 0.91577, 1094.2, 47.010,   219.97, 372.61, 1.0703 , 1.6024, 1.4651, 1.1053 , 71.559, 14.556,  143.66, 11.623"
        TestoTabella(36) = "15   ,0.95443, 0.94234, 1089.9, 48.450,   221.44, 373.03, 1.0753 , 1.6019, 1.4713, 1.1142 , 71.148, 14.686,  142.01, 11.680"
        TestoTabella(37) = "16   ,0.98170, 0.96947, 1085.6, 49.930,   222.91, 373.45, 1.0803 , 1.6014, 1.4776, 1.1234 , 70.737, 14.818,  140.38, 11.738"
        TestoTabella(38) = "17   ,1.0096 , 0.99719, 1081.2, 51.451,   224.38, 373.85, 1.0853 , 1.6009, 1.4841, 1.1329 , 70.327, 14.953,  138.76, 11.797"
        TestoTabella(39) = "18   ,1.0380 , 1.0255 , 1076.8, 53.013,   225.86, 374.25, 1.0903 , 1.6004, 1.4908, 1.1427 , 69.918, 15.090,  137.14, 11.857"
        TestoTabella(40) = "19   ,1.0670 , 1.0544 , 1072.4, 54.619,   227.35, 374.65, 1.0953 , 1.6000, 1.4977, 1.1528 , 69.508, 15.230,  135.54, 11.918"
        TestoTabella(41) = "20   ,1.0967 , 1.0839 , 1067.9, 56.269,   228.84, 375.03, 1.1003 , 1.5995, 1.5048, 1.1632 , 69.099, 15.374,  133.95, 11.980"
        TestoTabella(42) = "21   ,1.1269 , 1.1140 , 1063.4, 57.966,   230.34, 375.41, 1.1053 , 1.5990, 1.5122, 1.1740 , 68.690, 15.520,  132.37, 12.044"
        TestoTabella(43) = "22   ,1.1578 , 1.1448 , 1058.8, 59.710,   231.85, 375.78, 1.1103 , 1.5984, 1.5198, 1.1852 , 68.282, 15.669,  130.79, 12.109"
        TestoTabella(44) = "23   ,1.1893 , 1.1761 , 1054.2, 61.503,   233.36, 376.14, 1.1153 , 1.5979, 1.5277, 1.1967 , 67.874, 15.822,  129.23, 12.175"
        TestoTabella(45) = "24   ,1.2214 , 1.2081 , 1049.5, 63.347,   234.88, 376.50, 1.1204 , 1.5974, 1.5358, 1.2087 , 67.465, 15.979,  127.67, 12.243"
        TestoTabella(46) = "25   ,1.2542 , 1.2408 , 1044.8, 65.243,   236.40, 376.84, 1.1254 , 1.5968, 1.5443, 1.2212 , 67.057, 16.139,  126.13, 12.313"
        TestoTabella(47) = "26   ,1.2876 , 1.2741 , 1040.0, 67.194,   237.94, 377.18, 1.1304 , 1.5963, 1.5530, 1.2341 , 66.650, 16.303,  124.59, 12.384"
        TestoTabella(48) = "27   ,1.3217 , 1.3081 , 1035.2, 69.202,   239.48, 377.50, 1.1354 , 1.5957, 1.5621, 1.2475 , 66.242, 16.472,  123.06, 12.456"
        TestoTabella(49) = "28   ,1.3565 , 1.3427 , 1030.3, 71.268,   241.02, 377.82, 1.1405 , 1.5951, 1.5715, 1.2615 , 65.834, 16.645,  121.53, 12.531"
        TestoTabella(50) = "29   ,1.3920 , 1.3781 , 1025.3, 73.395,   242.58, 378.13, 1.1455 , 1.5945, 1.5813, 1.2760 , 65.427, 16.822,  120.01, 12.608"
        TestoTabella(51) = "30   ,1.4281 , 1.4141 , 1020.3, 75.585,   244.14, 378.42, 1.1506 , 1.5939, 1.5914, 1.2912 , 65.019, 17.005,  118.50, 12.686"
        TestoTabella(52) = "31   ,1.4649 , 1.4509 , 1015.2, 77.841,   245.72, 378.71, 1.1556 , 1.5932, 1.6020, 1.3071 , 64.611, 17.193,  116.99, 12.767"
        TestoTabella(53) = "32   ,1.5025 , 1.4883 , 1010.0, 80.164,   247.30, 378.98, 1.1607 , 1.5926, 1.6131, 1.3236 , 64.204, 17.387,  115.49, 12.850"
        TestoTabella(54) = "33   ,1.5408 , 1.5265 , 1004.8, 82.559,   248.89, 379.24, 1.1658 , 1.5919, 1.6246, 1.3410 , 63.796, 17.586,  114.00, 12.935"
        TestoTabella(55) = "34   ,1.5798 , 1.5654 , 999.49, 85.028,   250.49, 379.49, 1.1709 , 1.5912, 1.6367, 1.3591 , 63.388, 17.792,  112.51, 13.023"
        TestoTabella(56) = "35   ,1.6195 , 1.6051 , 994.10, 87.574,   252.10, 379.73, 1.1760 , 1.5905, 1.6493, 1.3782 , 62.980, 18.004,  111.02, 13.114"
        TestoTabella(57) = "36   ,1.6600 , 1.6455 , 988.63, 90.200,   253.71, 379.95, 1.1811 , 1.5897, 1.6625, 1.3983 , 62.571, 18.224,  109.53, 13.207"
        TestoTabella(58) = "37   ,1.7012 , 1.6866 , 983.08, 92.911,   255.34, 380.16, 1.1862 , 1.5889, 1.6764, 1.4194 , 62.163, 18.451,  108.05, 13.304"
        TestoTabella(59) = "38   ,1.7433 , 1.7286 , 977.43, 95.711,   256.98, 380.36, 1.1913 , 1.5881, 1.6910, 1.4416 , 61.754, 18.687,  106.58, 13.403"
        TestoTabella(60) = "39   ,1.7861 , 1.7710 , 971.69, 98.578,   258.63, 380.54, 1.1965 , 1.5873, 1.7064, 1.4648 , 61.344, 18.929,  105.10, 13.506"
        TestoTabella(61) = "40   ,1.8297 , 1.8148 , 965.86, 101.59,   260.30, 380.70, 1.2017 , 1.5864, 1.7226, 1.4900 , 60.935, 19.184,  103.63, 13.613"
        TestoTabella(62) = "41   ,1.8740 , 1.8592 , 959.92, 104.68,   261.97, 380.85, 1.2069 , 1.5855, 1.7397, 1.5163 , 60.525, 19.448,  102.15, 13.724"
        TestoTabella(63) = "42   ,1.9193 , 1.9043 , 953.87, 107.88,   263.66, 380.98, 1.2121 , 1.5846, 1.7578, 1.5444 , 60.114, 19.722,  100.68, 13.838"
        TestoTabella(64) = "43   ,1.9653 , 1.9503 , 947.71, 111.19,   265.36, 381.09, 1.2173 , 1.5836, 1.7771, 1.5742 , 59.704, 20.007,  99.209, 13.957"
        TestoTabella(65) = "44   ,2.0122 , 1.9972 , 941.42, 114.63,   267.07, 381.18, 1.2226 , 1.5826, 1.7976, 1.6061 , 59.293, 20.305,  97.735, 14.081"
        TestoTabella(66) = "45   ,2.0599 , 2.0449 , 935.01, 118.19,   268.80, 381.25, 1.2278 , 1.5815, 1.8194, 1.6402 , 58.881, 20.616,  96.259, 14.210"
        TestoTabella(67) = "46   ,2.1085 , 2.0934 , 928.46, 121.88,   270.54, 381.30, 1.2331 , 1.5804, 1.8427, 1.6768 , 58.469, 20.942,  94.780, 14.345"
        TestoTabella(68) = "47   ,2.1579 , 2.1429 , 921.77, 125.72,   272.30, 381.32, 1.2385 , 1.5792, 1.8678, 1.7162 , 58.057, 21.283,  93.298, 14.486"
        TestoTabella(69) = "48   ,2.2083 , 2.1932 , 914.93, 129.71,   274.08, 381.32, 1.2439 , 1.5780, 1.8947, 1.7588 , 57.645, 21.642,  91.811, 14.633"
        TestoTabella(70) = "49   ,2.2595 , 2.2445 , 907.92, 133.87,   275.88, 381.30, 1.2493 , 1.5767, 1.9238, 1.8050 , 57.232, 22.018,  90.319, 14.787"
        TestoTabella(71) = "50   ,2.3117 , 2.2967 , 900.74, 138.20,   277.69, 381.24, 1.2547 , 1.5754, 1.9554, 1.8553 , 56.820, 22.416,  88.819, 14.948"
        TestoTabella(72) = "51   ,2.3648 , 2.3498 , 893.36, 142.71,   279.52, 381.16, 1.2602 , 1.5739, 1.9897, 1.9103 , 56.407, 22.835,  87.312, 15.118"
        TestoTabella(73) = "52   ,2.4189 , 2.4039 , 885.79, 147.44,   281.38, 381.04, 1.2657 , 1.5724, 2.0272, 1.9707 , 55.996, 23.279,  85.794, 15.298"
        TestoTabella(74) = "53   ,2.4739 , 2.4590 , 877.99, 152.38,   283.26, 380.89, 1.2713 , 1.5708, 2.0684, 2.0375 , 55.585, 23.751,  84.266, 15.487"
        TestoTabella(75) = "54   ,2.5299 , 2.5151 , 869.96, 157.57,   285.17, 380.70, 1.2769 , 1.5691, 2.1140, 2.1116 , 55.176, 24.252,  82.724, 15.688"
        TestoTabella(76) = "55   ,2.5869 , 2.5722 , 861.66, 163.01,   287.10, 380.46, 1.2826 , 1.5673, 2.1647, 2.1944 , 54.768, 24.788,  81.166, 15.901"
        TestoTabella(77) = "56   ,2.6449 , 2.6304 , 853.08, 168.75,   289.07, 380.18, 1.2884 , 1.5654, 2.2214, 2.2877 , 54.364, 25.361,  79.590, 16.127"
        TestoTabella(78) = "57   ,2.7040 , 2.6896 , 844.18, 174.81,   291.06, 379.85, 1.2943 , 1.5634, 2.2855, 2.3935 , 53.964, 25.978,  77.993, 16.370"
        TestoTabella(79) = "58   ,2.7641 , 2.7499 , 834.93, 181.23,   293.10, 379.46, 1.3002 , 1.5612, 2.3586, 2.5148 , 53.571, 26.644,  76.372, 16.630"
        TestoTabella(80) = "59   ,2.8253 , 2.8112 , 825.28, 188.04,   295.17, 379.01, 1.3062 , 1.5588, 2.4428, 2.6552 , 53.185, 27.368,  74.722, 16.911"
        TestoTabella(81) = "60   ,2.8877 , 2.8738 , 815.18, 195.32,   297.29, 378.49, 1.3124 , 1.5562, 2.5410, 2.8198 , 52.812, 28.158,  73.038, 17.215"
        TestoTabella(82) = "61   ,2.9511 , 2.9375 , 804.57, 203.11,   299.46, 377.88, 1.3186 , 1.5535, 2.6573, 3.0156 , 52.455, 29.027,  71.313, 17.547"
        TestoTabella(83) = "62   ,3.0158 , 3.0024 , 793.37, 211.52,   301.69, 377.18, 1.3251 , 1.5504, 2.7975, 3.2523 , 52.122, 29.992,  69.541, 17.911"
        TestoTabella(84) = "63   ,3.0816 , 3.0686 , 781.46, 220.64,   303.99, 376.37, 1.3317 , 1.5471, 2.9700, 3.5446 , 51.822, 31.075,  67.709, 18.314"
        TestoTabella(85) = "64   ,3.1487 , 3.1360 , 768.71, 230.63,   306.38, 375.42, 1.3385 , 1.5434, 3.1883, 3.9151 , 51.571, 32.307,  65.806, 18.764"
        TestoTabella(86) = "65   ,3.2171 , 3.2048 , 754.92, 241.68,   308.86, 374.31, 1.3456 , 1.5392, 3.4742, 4.4002 , 51.390, 33.733,  63.810, 19.276"
        TestoTabella(87) = "66   ,3.2868 , 3.2750 , 739.80, 254.10,   311.48, 372.98, 1.3531 , 1.5345, 3.8661, 5.0633 , 51.314, 35.427,  61.696, 19.866"
        TestoTabella(88) = "67   ,3.3579 , 3.3467 , 722.93, 268.33,   314.27, 371.38, 1.3610 , 1.5290, 4.4384, 6.0256 , 51.400, 37.508,  59.420, 20.563"
        TestoTabella(89) = "68   ,3.4305 , 3.4201 , 703.56, 285.15,   317.30, 369.39, 1.3696 , 1.5223, 5.3573, 7.5505 , 51.754, 40.205,  56.911, 21.418"
        TestoTabella(90) = "69   ,3.5046 , 3.4952 , 680.26, 306.05,   320.71, 366.79, 1.3792 , 1.5140, 7.0814, 10.344 , 52.613, 44.031,  54.029, 22.526"
        ' Row 91 (70) is the last filled element, so indexes 92 to 150 hold Nothing.
        TestoTabella(91) = "70   ,3.5805 , 3.5724 , 649.51, 334.77,   324.84, 363.05, 1.3910 , 1.5024, 11.501, 17.160 , 54.798, 50.551,  50.431, 24.138"
        ' -----------------------------------------------------------------------------------
        ARI.RefrigNam = "R404A"
        ' Cooling branch. It reads rows at TE, TE+1, TE+5 and TU.
        If ARI.HeatOrCool = 2 Then
            ' Rows run from -20 to 70 for TE, TE+5 and TU, so error 048 is returned outside that
            ' range with all results cleared.
            If ARI.TE < -20 Or CInt(ARI.TE) > 65 Or CInt(ARI.TU) < -20 Or CInt(ARI.TU) > 70 Then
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

            ' ----------- Lettura dati ------------------------------------------------------------
            TempRiga = TestoTabella(CInt(ARI.TE) + 21) 'Riga delle temperature
            TempRiga1 = TestoTabella(CInt(ARI.TE) + 1 + 21)
            TempRiga3 = TestoTabella(CInt(ARI.TU) + 21) 'Temp. scarico
            ' The TE+5 row is used further down for the design pressure PreMax.
            TempRiga2 = TestoTabella(CInt(ARI.TE) + 5 + 21) ' Temp.+ 5 Gradi
            TempEnt = ARI.TE
            TempUsc = ARI.TU
            ' Start positions are 118 gas viscosity, 110 liquid viscosity, 33 gas density, 25
            ' liquid density, 93 liquid conductivity, 84 and 76 the two heat capacities, 43 and 51
            ' the two enthalpies, and 16 pressure. The columns at 7, 59, 68 and 101 are never
            ' read.
            ViscGas = CSng(Val(Mid(TempRiga, 118, 6)))
            ViscLiq = CSng(Val(Mid(TempRiga, 110, 6)))
            ' Width 7 takes the trailing comma as well, e.g. "15.364,", and Val stops at that comma.
            DensGas = CSng(Val(Mid(TempRiga, 33, 7)))
            DensLiq = CSng(Val(Mid(TempRiga, 25, 6)))
            Condlqd = CSng(Val(Mid(TempRiga, 93, 6)))
            CpVap = CSng(Val(Mid(TempRiga, 84, 6)))
            Vliq = CSng(Val(Mid(TempRiga, 76, 6)))
            Entaliq = CSng(Val(Mid(TempRiga, 43, 6)))
            Entavap = CSng(Val(Mid(TempRiga, 51, 6)))
            ' This reads the same column as Entaliq (position 43), but from the TU row rather than
            ' the TE row.
            EntaGas2 = CSng(Val(Mid(TempRiga3, 43, 6)))
            ' This reads the second (dew) pressure column. Width 6 keeps only six characters, so 0.59958
            ' is read as 0.5995.
            PreSat = CSng(Val(Mid(TempRiga, 16, 6)))
            PressSup2 = CSng(Val(Mid(TempRiga1, 16, 6)))

            ' ------------------------------ fine analisi su E - calcolo per U -----
            ARI.GasViscoPoise = ViscGas / 100000
            ARI.ViscoPoise = ViscLiq / 100000
            ' Density divided by 1000: 1221.5 becomes 1.2215.
            ARI.GasDensity = DensGas / 1000
            ARI.LiqDensity = DensLiq / 1000
            ' Dividing by 4.1868 turns kJ values into kcal values. The two enthalpy differences
            ' below use the same divisor.
            ARI.LiqHeatCapac = CSng(Vliq / 4.1868)
            ARI.CpRefGas = CSng(CpVap / 4.1868)
            ' The factor 0.86 turns W into kcal/h, so 85.923 becomes 0.0739. The next step multiplies the
            ' pressure rise over one degree (TE to TE+1) by 101.972, which converts MPa to metres of
            ' water. At TE 0 this gives (0.6189 - 0.5995) * 101.972 = 1.98.
            ARI.LiqConduct = CSng(Condlqd / 1000 * 0.86)
            ' ----------- CALCOLO delle CARATTERISTICHE TERMODINAMICHE ----------------------------------------------------
            ARI.mH2oPerGrado = CSng((PressSup2 - PreSat) * 101.972 / 1) ' Per grado di sottoraffreddamento
            'Calcolo del calore latente di evaporazione
            ARI.EvapoDeltEnt = CSng((Entavap - Entaliq) / (4.1868))
            'Qs.1 = freon J
            ARI.FreonDJ = CSng((Entavap - EntaGas2) / (4.1868))
            ' -------------------------------------------------------------------------------------------
            ' stesso calcolo eseguito sull'unita codice 6
            ARI.GasOutFract = 1.0#
            ' EvapoDeltEnt stays positive over the whole table (38.21 kJ at 70), so the division by it in
            ' GasInFract below cannot be by zero. At TE 0 it is (366.12 - 200.00) / 4.1868 = 39.68.
            ARI.EnvelopDrop = 0#
            ' Calcolo del grado di surriscaldamento in mandata
            ARI.GasInFract = ARI.GasOutFract - ARI.FreonDJ / ARI.EvapoDeltEnt

            ' ----- calcolo DJ (double Check) ed eventuale correzione
            If Abs(ARI.TU - ARI.FluidSaturTemp) < 5 Then
                ' se la temperatura di mandata e` compresa 
                ' nell'intervallo +-5C allora c'e` 
                'overfeed e quindi 
                TempUsc = ARI.TU
                ' Calcolo di DJ Freon
                ARI.FreonDJ = ARI.EvapoDeltEnt / AirUt2.DecP(ARI.Dati.Ricircolo)
                ' This is the overfeed case. FreonDJ above becomes latent heat divided by
                ' DecP(Ricircolo), the inlet gas fraction is forced to 0, and the outlet fraction
                ' becomes the reciprocal of the same DecP value.
                ARI.GasInFract = 0.0#
                ARI.GasOutFract = 1 / AirUt2.DecP(ARI.Dati.Ricircolo)
            End If
            ' EnvelopDrop is set to 0 just above, so InletSaturTemp ends up equal to
            ' FluidSaturTemp.
            ARI.InletSaturTemp = ARI.FluidSaturTemp - ARI.EnvelopDrop * (1 - ARI.GasInFract)
            ' The table pressure times 10 is stored on AriType, not on ARI, so the value is shared
            ' across calls rather than held per record.
            AriType.PressFreon = PreSat * 10
            ' The design pressure is ((P at TE+5) * 10 - 1) * 1.15. At TE 10 this is (9.423 - 1) * 1.15 =
            ' 9.69.
            PresStr = CStr(((Val(Mid(TempRiga2, 16, 6)) * 10 - 1) * 1.15))
            ARI.PreMax = CStr(AirUt2.VirgP(PresStr))
            AriType.PsPrj = CSng(Val(ARI.PreMax))
            ' Above 34 the result is error 084. With this table the computed value passes 34 from a
            ' cooling TE of 58 upward, where (30.686 - 1) * 1.15 = 34.1.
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
                ARI.ExtraPED = 0
                Exit Sub
            End If
            ' Column 1 of the TE+5 row gives the starting temperature for the search below.
            RifTE = Val(Mid(TempRiga2, 1, 4))
            ' Design pressures under 10 are raised to a floor of 10 for PreMax, and TempMax is set to 20.
            ' TsPrj is not written on this path.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "20"
                AriType.PsPrj = 10
                RifTE = 20
            Else
                ' This finds the first whole degree whose threshold P*10 - 1 reaches PreMax, then steps back
                ' one degree. At TE 10 the search starts from 15: 19 gives 9.544 and 20 gives 9.839 >= 9.69,
                ' so TempMax = 19. Because Loop Until tests at the end, the start row itself is never tested.
                Do
                    RifTE += 1
                    TempRiga = TestoTabella(RifTE + 21)
                    PresSat = CSng(Val(Mid(TempRiga, 16, 6)) * 10 - 1) ' Ps BAR assolute soglia
                Loop Until PresSat >= Val(ARI.PreMax)
                ' After the step back, TempMax is the last degree whose threshold stays below
                ' PreMax.
                RifTE -= 1
                PresStr = CStr(RifTE)
                ARI.TempMax = CStr(AirUt2.VirgP(PresStr))
                AriType.TsPrj = RifTE
            End If

            Exit Sub
        Else ' unita caldo
            ' Heating branch. TU is checked against 70 and TE against the first row, since the
            ' rows below are read at TE and TE-1.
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
            ' ----------- Lettura dati ------------------------------------------------------------
            TempRiga = TestoTabella(CInt(ARI.TE) + 21) 'Riga delle temperature
            ' Heating takes the pressure slope from TE-1 to TE, where cooling uses TE to TE+1. At TE 0
            ' this gives (0.5995 - 0.5806) * 101.972 = 1.93.
            TempRiga1 = TestoTabella(CInt(ARI.TE) - 1 + 21)
            TempSat = ARI.TE
            ViscGas = CSng(Val(Mid(TempRiga, 118, 6)))
            ViscLiq = CSng(Val(Mid(TempRiga, 110, 6)))
            DensGas = CSng(Val(Mid(TempRiga, 33, 7)))
            DensLiq = CSng(Val(Mid(TempRiga, 25, 6)))
            Condlqd = CSng(Val(Mid(TempRiga, 93, 6)))
            CpVap = CSng(Val(Mid(TempRiga, 84, 6)))
            Vliq = CSng(Val(Mid(TempRiga, 76, 6)))
            Entaliq = CSng(Val(Mid(TempRiga, 43, 6)))
            Entavap = CSng(Val(Mid(TempRiga, 51, 6)))
            PreSat = CSng(Val(Mid(TempRiga, 16, 6)))
            PressSup2 = CSng(Val(Mid(TempRiga1, 16, 6)))

            ' Heating bases the design pressure on TE itself, not on TE+5. At TE 40 it is (18.148 - 1) *
            ' 1.15 = 19.72.
            AriType.PressFreon = PreSat * 10
            PresStr = CStr(((AriType.PressFreon - 1) * 1.15))
            ARI.PreMax = CStr(AirUt2.VirgP(PresStr))
            ' ------------------------------ fine analisi su E - calcolo per U -----
            ARI.GasViscoPoise = ViscGas / 100000
            ARI.ViscoPoise = ViscLiq / 100000
            ARI.GasDensity = DensGas / 1000
            ARI.LiqDensity = DensLiq / 1000
            ARI.LiqHeatCapac = CSng(Vliq / 4.1868)
            ARI.CpRefGas = CSng(CpVap / 4.1868)
            ARI.LiqConduct = CSng(Condlqd / 1000 * 0.86)
            ' ----------- CALCOLO delle CARATTERISTICHE TERMODINAMICHE ----------------------------------------------------
            ARI.mH2oPerGrado = CSng((PreSat - PressSup2) * 101.972 / 1) ' Per grado di sottoraffreddamento

            'Calcolo del calore latente di evaporazione
            ARI.EvapoDeltEnt = CSng((Entavap - Entaliq) / 4.1868)
            'Qs.1 = freon J
            ARI.EnvelopDrop = 0
            ' This is latent heat plus the superheat from FluidSaturTemp up to TU. At TE 40 with TU 20
            ' above saturation: 28.76 + 0.3559 * 20 = 35.87.
            ARI.FreonDJ = ARI.EvapoDeltEnt + ARI.CpRefGas * (ARI.TU - ARI.FluidSaturTemp)
            AriType.PressFreon = PreSat * 10
            PresStr = CStr(((AriType.PressFreon - 1) * 1.15))
            ARI.PreMax = CStr(AirUt2.VirgP(PresStr))

            ' elimino i valori non estrapolabili
            AriType.PsPrj = CSng(Val(ARI.PreMax))
            ' Same 34 limit as cooling. Here the computed value first exceeds it at TE 63, where (30.686 -
            ' 1) * 1.15 = 34.1.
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
                ARI.ExtraPED = 0
                Exit Sub
            End If
            ' The search starts from the TE row, so the result can never be lower than TE.
            RifTE = Val(Mid(TempRiga, 1, 4))
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "20"
                AriType.PsPrj = 10
                RifTE = 20
            Else
                ' At TE 40, 45 gives 19.449 and 46 gives 19.934 >= 19.72, so after the step back TempMax = 45.
                Do
                    RifTE += 1
                    TempRiga = TestoTabella(RifTE + 21)
                    PresSat = CSng(Val(Mid(TempRiga, 16, 6)) * 10 - 1)  ' Ps BAR assolute soglia
                Loop Until PresSat >= Val(ARI.PreMax)
                RifTE -= 1
                PresStr = CStr(RifTE)
                ARI.TempMax = CStr(AirUt2.VirgP(PresStr))
                AriType.TsPrj = RifTE
            End If
            Exit Sub
        End If
    End Sub

End Class
