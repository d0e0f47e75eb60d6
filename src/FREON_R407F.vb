Imports System.Math
''' <summary>
''' Saturation table for R407F with one row per whole degree, plus the lookup that reads it.
''' </summary>
Public Class FREON_R407F
    ' R407F (R32/R125/R134a 30/30/40 mass %) saturation properties, one row per whole degree from
    ' -20 to 70 C, computed for this project with our own evaluator from published equations:
    ' multi-fluid Helmholtz mixture model of Lemmon & Jacobsen, JPCRD 33 (2004) 593, with the
    ' pure-fluid equations R32 Tillner-Roth & Yokozeki, JPCRD 26 (1997); R125 Lemmon & Jacobsen,
    ' JPCRD 34 (2005); R134a Tillner-Roth & Baehr, JPCRD 23 (1994). Coefficients as published
    ' (also in CoolProp's MIT-licensed fluid files). Liquid columns are at the bubble point and
    ' vapour columns at the dew point, both with the bulk composition; IIR reference state (h =
    ' 200 kJ/kg, s = 1 kJ/kg K for the bubble-point liquid at 0 C). Transport: liquid viscosity
    ' Grunberg-Nissan (G=0), liquid conductivity Li (1976), vapour dilute viscosity Wilke (1950),
    ' vapour dilute conductivity Wassiljewa with Mason-Saxena (1958) (all as given in Poling,
    ' Prausnitz & O'Connell, The Properties of Gases and Liquids, 5th ed., 2001), components taken
    ' at the mixture temperature and reduced density, plus the component density (residual) terms
    ' and a simplified Olchowy-Sengers (1989) critical enhancement computed with the mixture
    ' equation of state. Component correlations: R32 Huber, Laesecke & Perkins (2003, extended
    ' corresponding states, propane reference, propane from Vogel et al. 1998 and Marsh et al.
    ' 2002); R125 Huber & Laesecke (2006) and Perkins & Huber (2006); R134a Huber et al. (2003)
    ' and Perkins et al. (2000); R143a Klein et al. (1997) and McLinden et al. (2000) (extended
    ' corresponding states, R134a reference).
    '
    ' Layout and logic are those of FREON_R407C.vb (the nearest sibling in kind and pressure
    ' level: an R32/R125/R134a-based zeotropic blend), with the 16-column row layout at the same
    ' character positions (numbers written to five significant digits as in FREON_R417A.vb): T,
    ' bubble P, dew P (MPa), liquid and vapour density (kg/m3), enthalpy (kJ/kg), entropy (kJ/kg
    ' K), cp (kJ/kg K), conductivity (mW/m K), viscosity (uPa s), glide (K). The glide column is
    ' the dew temperature minus the bubble temperature at the bubble pressure of the row, the same
    ' quantity as the R407C sibling's column. The design-pressure limit must let the TempMax
    ' search find a row with P*10 - 1 >= PreMax; the last row (70) reaches 3.5292 * 10 - 1 =
    ' 34.29, so the limit is 34: the R407C sibling's own limit of 34, which this table still
    ' satisfies. The fixed TempMax for design pressures under 10 is 18, the last whole degree
    ' whose bubble pressure * 10 - 1 stays below 10 (the rule behind the siblings' 22, 29, 10 and
    ' 42).
    ''' <summary>
    ''' Fills ARI from the table rows for TE and TU. HeatOrCool = 2 takes the cooling branch, and
    ''' any other value takes the heating branch. On a range or pressure failure the method sets
    ''' ErCode, zeroes the outputs and returns early.
    ''' </summary>
    Public Shared Sub R407F_ThermCaract(ByRef ARI As AriType.Aridata)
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
        Tabella(1) = "-20 ,  0.3118, 0.2459, 1288.6,  10.348 , 171.70,  404.53,  0.8934,  1.8256, 1.3841,  0.8744,  112.81,  10.254, 239.84,  10.596, 5.9"
        Tabella(2) = "-19 ,  0.3239, 0.2561, 1285.2,  10.761 , 173.08,  405.05,  0.8988,  1.8238, 1.3865,  0.8793,  112.25,  10.337, 236.82,  10.639, 5.9"
        Tabella(3) = "-18 ,  0.3363, 0.2667, 1281.9,  11.187 , 174.48,  405.56,  0.9042,  1.8220, 1.3890,  0.8843,  111.70,  10.422, 233.85,  10.682, 5.9"
        Tabella(4) = "-17 ,  0.3491, 0.2776, 1278.5,  11.626 , 175.87,  406.08,  0.9097,  1.8203, 1.3916,  0.8893,  111.14,  10.507, 230.93,  10.725, 5.9"
        Tabella(5) = "-16 ,  0.3623, 0.2889, 1275.1,  12.079 , 177.26,  406.59,  0.9150,  1.8186, 1.3942,  0.8944,  110.59,  10.593, 228.06,  10.768, 5.9"
        Tabella(6) = "-15 ,  0.3758, 0.3005, 1271.6,  12.545 , 178.66,  407.09,  0.9204,  1.8169, 1.3968,  0.8995,  110.03,  10.680, 225.23,  10.811, 5.8"
        Tabella(7) = "-14 ,  0.3897, 0.3125, 1268.2,  13.026 , 180.06,  407.60,  0.9258,  1.8152, 1.3996,  0.9047,  109.48,  10.767, 222.44,  10.854, 5.8"
        Tabella(8) = "-13 ,  0.4041, 0.3248, 1264.7,  13.521 , 181.47,  408.10,  0.9312,  1.8136, 1.4023,  0.9100,  108.92,  10.856, 219.69,  10.897, 5.8"
        Tabella(9) = "-12 ,  0.4188, 0.3376, 1261.3,  14.031 , 182.88,  408.59,  0.9365,  1.8119, 1.4052,  0.9153,  108.37,  10.946, 216.99,  10.941, 5.8"
        Tabella(10) = "-11 ,  0.4339, 0.3507, 1257.8,  14.557 , 184.29,  409.09,  0.9419,  1.8103, 1.4081,  0.9207,  107.82,  11.036, 214.32,  10.984, 5.8"
        Tabella(11) = "-10 ,  0.4494, 0.3641, 1254.3,  15.098 , 185.70,  409.58,  0.9472,  1.8087, 1.4111,  0.9262,  107.27,  11.128, 211.70,  11.028, 5.7"
        Tabella(12) = "-9  ,  0.4654, 0.3780, 1250.8,  15.655 , 187.11,  410.06,  0.9525,  1.8071, 1.4141,  0.9317,  106.72,  11.220, 209.11,  11.072, 5.7"
        Tabella(13) = "-8  ,  0.4817, 0.3923, 1247.2,  16.228 , 188.53,  410.54,  0.9578,  1.8056, 1.4172,  0.9373,  106.16,  11.314, 206.56,  11.116, 5.7"
        Tabella(14) = "-7  ,  0.4985, 0.4070, 1243.7,  16.818 , 189.95,  411.02,  0.9631,  1.8040, 1.4204,  0.9430,  105.61,  11.408, 204.04,  11.160, 5.7"
        Tabella(15) = "-6  ,  0.5158, 0.4221, 1240.1,  17.425 , 191.38,  411.50,  0.9684,  1.8025, 1.4237,  0.9488,  105.06,  11.504, 201.56,  11.205, 5.7"
        Tabella(16) = "-5  ,  0.5335, 0.4376, 1236.5,  18.050 , 192.81,  411.97,  0.9737,  1.8010, 1.4270,  0.9546,  104.51,  11.601, 199.11,  11.250, 5.6"
        Tabella(17) = "-4  ,  0.5516, 0.4536, 1232.9,  18.693 , 194.24,  412.43,  0.9790,  1.7995, 1.4304,  0.9605,  103.96,  11.699, 196.70,  11.294, 5.6"
        Tabella(18) = "-3  ,  0.5702, 0.4700, 1229.2,  19.354 , 195.67,  412.90,  0.9843,  1.7980, 1.4339,  0.9665,  103.41,  11.799, 194.32,  11.340, 5.6"
        Tabella(19) = "-2  ,  0.5893, 0.4868, 1225.6,  20.033 , 197.11,  413.35,  0.9895,  1.7965, 1.4374,  0.9725,  102.87,  11.899, 191.97,  11.385, 5.6"
        Tabella(20) = "-1  ,  0.6089, 0.5041, 1221.9,  20.732 , 198.55,  413.81,  0.9948,  1.7951, 1.4411,  0.9787,  102.32,  12.001, 189.66,  11.430, 5.5"
        Tabella(21) = "0   ,  0.6289, 0.5219, 1218.2,  21.451 , 200.00,  414.26,  1.0000,  1.7936, 1.4448,  0.9849,  101.77,  12.104, 187.37,  11.476, 5.5"
        Tabella(22) = "1   ,  0.6494, 0.5402, 1214.5,  22.190 , 201.45,  414.70,  1.0052,  1.7922, 1.4486,  0.9913,  101.22,  12.209, 185.12,  11.522, 5.5"
        Tabella(23) = "2   ,  0.6705, 0.5589, 1210.8,  22.950 , 202.90,  415.14,  1.0105,  1.7908, 1.4525,  0.9977,  100.67,  12.315, 182.89,  11.569, 5.5"
        Tabella(24) = "3   ,  0.6920, 0.5781, 1207.0,  23.731 , 204.36,  415.58,  1.0157,  1.7894, 1.4565,  1.0042,  100.13,  12.422, 180.69,  11.615, 5.5"
        Tabella(25) = "4   ,  0.7141, 0.5978, 1203.2,  24.533 , 205.82,  416.01,  1.0209,  1.7880, 1.4606,  1.0109,  99.580,  12.531, 178.52,  11.662, 5.4"
        Tabella(26) = "5   ,  0.7367, 0.6181, 1199.4,  25.358 , 207.28,  416.44,  1.0261,  1.7866, 1.4648,  1.0176,  99.034,  12.641, 176.37,  11.710, 5.4"
        Tabella(27) = "6   ,  0.7598, 0.6388, 1195.6,  26.205 , 208.75,  416.86,  1.0313,  1.7852, 1.4691,  1.0244,  98.488,  12.753, 174.25,  11.757, 5.4"
        Tabella(28) = "7   ,  0.7835, 0.6601, 1191.7,  27.076 , 210.22,  417.27,  1.0365,  1.7838, 1.4735,  1.0314,  97.942,  12.867, 172.16,  11.805, 5.4"
        Tabella(29) = "8   ,  0.8077, 0.6819, 1187.8,  27.971 , 211.70,  417.68,  1.0417,  1.7825, 1.4780,  1.0384,  97.396,  12.982, 170.09,  11.854, 5.3"
        Tabella(30) = "9   ,  0.8324, 0.7042, 1183.9,  28.890 , 213.18,  418.09,  1.0469,  1.7811, 1.4826,  1.0456,  96.851,  13.100, 168.05,  11.903, 5.3"
        Tabella(31) = "10  ,  0.8578, 0.7272, 1180.0,  29.834 , 214.67,  418.49,  1.0520,  1.7798, 1.4874,  1.0530,  96.306,  13.219, 166.03,  11.952, 5.3"
        Tabella(32) = "11  ,  0.8837, 0.7506, 1176.0,  30.804 , 216.16,  418.88,  1.0572,  1.7784, 1.4922,  1.0604,  95.761,  13.339, 164.04,  12.002, 5.3"
        Tabella(33) = "12  ,  0.9101, 0.7746, 1172.0,  31.801 , 217.65,  419.27,  1.0624,  1.7771, 1.4972,  1.0680,  95.217,  13.462, 162.06,  12.052, 5.2"
        Tabella(34) = "13  ,  0.9372, 0.7993, 1168.0,  32.824 , 219.15,  419.65,  1.0676,  1.7758, 1.5023,  1.0757,  94.672,  13.587, 160.11,  12.102, 5.2"
        Tabella(35) = "14  ,  0.9649, 0.8245, 1163.9,  33.875 , 220.66,  420.03,  1.0727,  1.7745, 1.5076,  1.0836,  94.128,  13.713, 158.18,  12.153, 5.2"
        Tabella(36) = "15  ,  0.9931, 0.8503, 1159.8,  34.955 , 222.16,  420.40,  1.0779,  1.7731, 1.5129,  1.0917,  93.584,  13.842, 156.27,  12.205, 5.2"
        Tabella(37) = "16  ,  1.0220, 0.8767, 1155.7,  36.064 , 223.68,  420.77,  1.0830,  1.7718, 1.5185,  1.0999,  93.040,  13.973, 154.39,  12.257, 5.1"
        Tabella(38) = "17  ,  1.0515, 0.9037, 1151.5,  37.203 , 225.20,  421.12,  1.0882,  1.7705, 1.5241,  1.1083,  92.496,  14.107, 152.52,  12.310, 5.1"
        Tabella(39) = "18  ,  1.0816, 0.9313, 1147.4,  38.373 , 226.72,  421.47,  1.0934,  1.7692, 1.5300,  1.1169,  91.953,  14.242, 150.67,  12.363, 5.1"
        Tabella(40) = "19  ,  1.1124, 0.9596, 1143.1,  39.575 , 228.25,  421.82,  1.0985,  1.7679, 1.5359,  1.1257,  91.409,  14.381, 148.84,  12.417, 5.0"
        Tabella(41) = "20  ,  1.1438, 0.9886, 1138.9,  40.809 , 229.79,  422.15,  1.1037,  1.7666, 1.5421,  1.1346,  90.866,  14.521, 147.03,  12.471, 5.0"
        Tabella(42) = "21  ,  1.1759, 1.0182, 1134.6,  42.077 , 231.33,  422.48,  1.1088,  1.7653, 1.5484,  1.1438,  90.322,  14.665, 145.24,  12.527, 5.0"
        Tabella(43) = "22  ,  1.2086, 1.0484, 1130.3,  43.380 , 232.87,  422.81,  1.1140,  1.7640, 1.5549,  1.1533,  89.779,  14.811, 143.46,  12.583, 5.0"
        Tabella(44) = "23  ,  1.2420, 1.0793, 1125.9,  44.717 , 234.42,  423.12,  1.1191,  1.7627, 1.5616,  1.1629,  89.236,  14.959, 141.70,  12.639, 4.9"
        Tabella(45) = "24  ,  1.2761, 1.1110, 1121.5,  46.091 , 235.98,  423.43,  1.1243,  1.7613, 1.5685,  1.1729,  88.692,  15.111, 139.96,  12.697, 4.9"
        Tabella(46) = "25  ,  1.3109, 1.1433, 1117.1,  47.503 , 237.55,  423.73,  1.1294,  1.7600, 1.5756,  1.1831,  88.149,  15.266, 138.23,  12.755, 4.9"
        Tabella(47) = "26  ,  1.3464, 1.1763, 1112.6,  48.953 , 239.12,  424.02,  1.1346,  1.7587, 1.5830,  1.1935,  87.606,  15.424, 136.52,  12.814, 4.8"
        Tabella(48) = "27  ,  1.3826, 1.2100, 1108.1,  50.443 , 240.69,  424.30,  1.1397,  1.7574, 1.5905,  1.2043,  87.062,  15.585, 134.83,  12.874, 4.8"
        Tabella(49) = "28  ,  1.4195, 1.2445, 1103.5,  51.974 , 242.28,  424.57,  1.1449,  1.7560, 1.5983,  1.2154,  86.519,  15.750, 133.15,  12.935, 4.8"
        Tabella(50) = "29  ,  1.4571, 1.2797, 1098.9,  53.548 , 243.87,  424.83,  1.1500,  1.7547, 1.6063,  1.2268,  85.975,  15.919, 131.49,  12.997, 4.7"
        Tabella(51) = "30  ,  1.4954, 1.3157, 1094.2,  55.165 , 245.46,  425.09,  1.1552,  1.7534, 1.6146,  1.2386,  85.431,  16.091, 129.84,  13.060, 4.7"
        Tabella(52) = "31  ,  1.5345, 1.3524, 1089.5,  56.827 , 247.07,  425.33,  1.1604,  1.7520, 1.6232,  1.2507,  84.888,  16.267, 128.20,  13.124, 4.7"
        Tabella(53) = "32  ,  1.5744, 1.3899, 1084.8,  58.535 , 248.68,  425.57,  1.1655,  1.7506, 1.6321,  1.2633,  84.343,  16.447, 126.57,  13.190, 4.6"
        Tabella(54) = "33  ,  1.6150, 1.4282, 1079.9,  60.291 , 250.30,  425.79,  1.1707,  1.7493, 1.6413,  1.2762,  83.799,  16.632, 124.96,  13.256, 4.6"
        Tabella(55) = "34  ,  1.6564, 1.4673, 1075.1,  62.097 , 251.93,  426.01,  1.1759,  1.7479, 1.6508,  1.2896,  83.255,  16.820, 123.36,  13.324, 4.6"
        Tabella(56) = "35  ,  1.6985, 1.5071, 1070.2,  63.955 , 253.56,  426.21,  1.1811,  1.7465, 1.6606,  1.3035,  82.710,  17.014, 121.78,  13.393, 4.5"
        Tabella(57) = "36  ,  1.7415, 1.5478, 1065.2,  65.865 , 255.20,  426.40,  1.1863,  1.7451, 1.6709,  1.3179,  82.165,  17.213, 120.20,  13.463, 4.5"
        Tabella(58) = "37  ,  1.7852, 1.5894, 1060.2,  67.831 , 256.85,  426.59,  1.1915,  1.7437, 1.6815,  1.3328,  81.620,  17.417, 118.64,  13.535, 4.5"
        Tabella(59) = "38  ,  1.8298, 1.6318, 1055.1,  69.853 , 258.51,  426.75,  1.1967,  1.7422, 1.6925,  1.3483,  81.074,  17.626, 117.08,  13.608, 4.4"
        Tabella(60) = "39  ,  1.8752, 1.6750, 1049.9,  71.935 , 260.18,  426.91,  1.2019,  1.7408, 1.7040,  1.3644,  80.528,  17.841, 115.54,  13.683, 4.4"
        Tabella(61) = "40  ,  1.9214, 1.7191, 1044.7,  74.077 , 261.86,  427.06,  1.2071,  1.7393, 1.7159,  1.3811,  79.982,  18.062, 114.01,  13.760, 4.3"
        Tabella(62) = "41  ,  1.9684, 1.7641, 1039.4,  76.284 , 263.55,  427.19,  1.2123,  1.7378, 1.7283,  1.3985,  79.435,  18.289, 112.48,  13.838, 4.3"
        Tabella(63) = "42  ,  2.0163, 1.8100, 1034.1,  78.556 , 265.24,  427.30,  1.2176,  1.7363, 1.7413,  1.4166,  78.888,  18.523, 110.97,  13.919, 4.3"
        Tabella(64) = "43  ,  2.0650, 1.8568, 1028.6,  80.898 , 266.95,  427.41,  1.2228,  1.7348, 1.7549,  1.4356,  78.340,  18.764, 109.46,  14.001, 4.2"
        Tabella(65) = "44  ,  2.1147, 1.9046, 1023.1,  83.311 , 268.67,  427.49,  1.2281,  1.7332, 1.7691,  1.4554,  77.792,  19.012, 107.96,  14.085, 4.2"
        Tabella(66) = "45  ,  2.1651, 1.9532, 1017.6,  85.799 , 270.40,  427.57,  1.2334,  1.7316, 1.7839,  1.4761,  77.243,  19.269, 106.47,  14.172, 4.1"
        Tabella(67) = "46  ,  2.2165, 2.0029, 1011.9,  88.365 , 272.14,  427.62,  1.2387,  1.7300, 1.7995,  1.4978,  76.693,  19.533, 104.99,  14.261, 4.1"
        Tabella(68) = "47  ,  2.2688, 2.0535, 1006.1,  91.012 , 273.89,  427.66,  1.2440,  1.7284, 1.8159,  1.5205,  76.144,  19.807, 103.51,  14.353, 4.1"
        Tabella(69) = "48  ,  2.3220, 2.1051, 1000.3,  93.745 , 275.65,  427.69,  1.2494,  1.7267, 1.8332,  1.5444,  75.593,  20.090, 102.04,  14.447, 4.0"
        Tabella(70) = "49  ,  2.3761, 2.1576, 994.37,  96.566 , 277.43,  427.69,  1.2547,  1.7250, 1.8513,  1.5695,  75.042,  20.383, 100.57,  14.544, 4.0"
        Tabella(71) = "50  ,  2.4311, 2.2112, 988.34,  99.481 , 279.22,  427.68,  1.2601,  1.7233, 1.8706,  1.5960,  74.490,  20.687, 99.112,  14.644, 3.9"
        Tabella(72) = "51  ,  2.4871, 2.2659, 982.21,  102.49 , 281.02,  427.64,  1.2655,  1.7215, 1.8909,  1.6240,  73.937,  21.002, 97.655,  14.747, 3.9"
        Tabella(73) = "52  ,  2.5440, 2.3216, 975.96,  105.61 , 282.84,  427.59,  1.2709,  1.7197, 1.9125,  1.6535,  73.384,  21.329, 96.202,  14.853, 3.8"
        Tabella(74) = "53  ,  2.6019, 2.3783, 969.60,  108.84 , 284.67,  427.51,  1.2763,  1.7178, 1.9354,  1.6848,  72.830,  21.669, 94.752,  14.964, 3.8"
        Tabella(75) = "54  ,  2.6607, 2.4362, 963.12,  112.18 , 286.52,  427.41,  1.2818,  1.7159, 1.9599,  1.7181,  72.276,  22.024, 93.304,  15.078, 3.7"
        Tabella(76) = "55  ,  2.7205, 2.4951, 956.51,  115.64 , 288.39,  427.29,  1.2873,  1.7140, 1.9861,  1.7535,  71.720,  22.393, 91.858,  15.196, 3.7"
        Tabella(77) = "56  ,  2.7814, 2.5552, 949.76,  119.23 , 290.27,  427.14,  1.2929,  1.7119, 2.0142,  1.7912,  71.164,  22.778, 90.412,  15.319, 3.6"
        Tabella(78) = "57  ,  2.8432, 2.6164, 942.87,  122.95 , 292.17,  426.97,  1.2984,  1.7099, 2.0444,  1.8316,  70.608,  23.181, 88.965,  15.447, 3.5"
        Tabella(79) = "58  ,  2.9061, 2.6789, 935.82,  126.82 , 294.10,  426.76,  1.3040,  1.7077, 2.0770,  1.8749,  70.051,  23.602, 87.517,  15.580, 3.5"
        Tabella(80) = "59  ,  2.9700, 2.7425, 928.60,  130.84 , 296.04,  426.53,  1.3097,  1.7056, 2.1123,  1.9215,  69.494,  24.044, 86.066,  15.718, 3.4"
        Tabella(81) = "60  ,  3.0349, 2.8073, 921.20,  135.03 , 298.01,  426.26,  1.3154,  1.7033, 2.1507,  1.9717,  68.936,  24.508, 84.611,  15.863, 3.4"
        Tabella(82) = "61  ,  3.1009, 2.8733, 913.61,  139.40 , 300.00,  425.96,  1.3211,  1.7009, 2.1927,  2.0261,  68.379,  24.996, 83.151,  16.014, 3.3"
        Tabella(83) = "62  ,  3.1680, 2.9407, 905.80,  143.95 , 302.01,  425.62,  1.3270,  1.6985, 2.2388,  2.0852,  67.822,  25.510, 81.684,  16.173, 3.2"
        Tabella(84) = "63  ,  3.2361, 3.0093, 897.77,  148.72 , 304.06,  425.25,  1.3328,  1.6960, 2.2896,  2.1497,  67.266,  26.053, 80.208,  16.339, 3.2"
        Tabella(85) = "64  ,  3.3053, 3.0793, 889.49,  153.70 , 306.13,  424.82,  1.3388,  1.6934, 2.3459,  2.2205,  66.712,  26.628, 78.721,  16.515, 3.1"
        Tabella(86) = "65  ,  3.3757, 3.1506, 880.93,  158.92 , 308.24,  424.36,  1.3448,  1.6906, 2.4089,  2.2984,  66.160,  27.238, 77.221,  16.700, 3.0"
        Tabella(87) = "66  ,  3.4471, 3.2234, 872.08,  164.41 , 310.39,  423.84,  1.3509,  1.6878, 2.4796,  2.3848,  65.612,  27.887, 75.706,  16.896, 3.0"
        Tabella(88) = "67  ,  3.5197, 3.2975, 862.88,  170.19 , 312.57,  423.26,  1.3570,  1.6848, 2.5597,  2.4810,  65.069,  28.580, 74.172,  17.104, 2.9"
        Tabella(89) = "68  ,  3.5934, 3.3732, 853.32,  176.29 , 314.80,  422.63,  1.3633,  1.6816, 2.6512,  2.5891,  64.534,  29.322, 72.616,  17.325, 2.8"
        Tabella(90) = "69  ,  3.6682, 3.4504, 843.33,  182.75 , 317.08,  421.93,  1.3698,  1.6783, 2.7568,  2.7114,  64.009,  30.120, 71.034,  17.562, 2.7"
        Tabella(91) = "70  ,  3.7442, 3.5292, 832.87,  189.60 , 319.42,  421.15,  1.3763,  1.6748, 2.8800,  2.8510,  63.499,  30.981, 69.420,  17.816, 2.6"

        ARI.RefrigNam = "R407F"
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
            ' This is a forward difference over one degree. At TE = 0, (0.5402 - 0.5219) * 101.972 = 1.87.
            ARI.mH2oPerGrado = (Ps - Pressx) * 101.972 / 1

            ' 4.1868 is the kJ-to-kcal factor, also applied to LiqHeatCapac and CpRefGas. At TE = 0,
            ' (414.26 - 200.00) / 4.1868 = 51.18.
            ARI.EvapoDeltEnt = (Hg - Hf) / 4.1868
            ARI.FreonDJ = (Hg - Tfx) / 4.1868
            ARI.GasOutFract = 1
            ' The inlet fraction is what is left after taking the enthalpy from the TU liquid row up to
            ' saturated vapour at TE. At TE = 0 and TU = 40, FreonDJ = 152.40 / 4.1868 = 36.40 and
            ' GasInFract = 1 - 152.40 / 214.26 = 0.289.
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
            ' 16 of the 1-degree row is 5.5, and a GasInFract of 0.289 gives FluidSaturTemp - 3.91.
            ARI.InletSaturTemp = ARI.FluidSaturTemp - ARI.EnvelopDrop * (1 - ARI.GasInFract)
            ' This is written to AriType rather than to ARI, so the value is shared instead of
            ' held per record. PsPrj and TsPrj work the same way.
            AriType.PressFreon = Pressx * 10
            ' Design pressure is taken five degrees above TE as (column 3 * 10 - 1) * 1.15. At TE = 0, the
            ' 5-degree row gives (6.181 - 1) * 1.15 = 5.96.
            Stringa = CStr((Val(Mid(data, 16, 6)) * 10 - 1) * 1.15)
            ARI.PreMax = CStr(AirUt2.VirgP(Stringa))
            AriType.PsPrj = Val(ARI.PreMax)
            ' The limit of 34 is passed once column 3 exceeds about 3.057. In cooling that happens when
            ' the data row is 64 or more, which means TE is 59 or more.
            If AriType.PsPrj > 34 Then
                ' Code 084 means the design pressure is over 34. This reset leaves GasInFract and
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
            ' Below 10, the limits are fixed at 10 and 18 instead of being looked up.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "18"
                AriType.PsPrj = 10
                AriType.TsPrj = 18
            Else
                ' This loop walks up from the row after data until column 3 * 10 - 1 reaches PreMax, then
                ' steps back one. That leaves the highest row still below PreMax. For example, with TE = 15
                ' and PreMax near 10.22, rows 21 to 24 give 9.18, 9.48, 9.79, 10.11. Row 25 gives 10.43 and
                ' ends the loop, so TempMax is 24. The loop has no bound of its own and needs a row at or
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
            ' - FluidSaturTemp = 20, it is 165.20 / 4.1868 + (1.3811 / 4.1868) * 20 = 39.46 + 6.60 =
            ' 46.05.
            ARI.FreonDJ = ARI.EvapoDeltEnt + (ARI.CpRefGas) * (ARI.TU - ARI.FluidSaturTemp)
            AriType.PressFreon = Pressx * 10
            data = CStr((AriType.PressFreon - 1) * 1.15)
            ARI.PreMax = CStr(AirUt2.VirgP(data))
            AriType.PsPrj = Val(ARI.PreMax)
            ' In heating, the limit of 34 is passed from TE = 64 upward.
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
            ' The search here starts from the TE row, not from five degrees above it.
            Temsat = Val(Mid(Temp1, 1, 4))
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "18"
                AriType.PsPrj = 10
                AriType.TsPrj = 18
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
