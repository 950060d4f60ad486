-- Tables of the Dental Category master page. Loading this again keeps what is there.
CREATE TABLE IF NOT EXISTS dental_procedure (
    pro_code text PRIMARY KEY,
    pro_desc text NOT NULL
);

CREATE TABLE IF NOT EXISTS dental_category (
    dc_code serial PRIMARY KEY,
    cat_desc text NOT NULL,
    cat_alias text NOT NULL,
    status text NOT NULL,
    user_code text NOT NULL
);

-- cancelled: '0' active, 'C' removed from the category.
CREATE TABLE IF NOT EXISTS dental_category_item (
    dc_code integer NOT NULL REFERENCES dental_category,
    pro_code text NOT NULL REFERENCES dental_procedure,
    cancelled text NOT NULL DEFAULT '0',
    PRIMARY KEY (dc_code, pro_code)
);

INSERT INTO dental_procedure (pro_code, pro_desc) VALUES
    ('DP01', 'Oral examination'),
    ('DP02', 'Tooth extraction'),
    ('DP03', 'Root canal treatment'),
    ('DP04', 'Composite filling'),
    ('DP05', 'Scaling and polishing'),
    ('DP06', 'Dental crown')
ON CONFLICT DO NOTHING;
